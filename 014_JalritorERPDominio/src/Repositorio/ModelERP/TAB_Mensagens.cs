/*
 * Entity row of an internal message from a required sender user. It has a recipient user key that
 * may be null and a string of recipient e-mails, read state and a box type. It extends EntidadeRN
 * so it can be validated before it is saved.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Mensagens : EntidadeRN
	{
		public int Cod { get; set; }
		public string EmailDestinatarios { get; set; }
		public string Assunto { get; set; }
		public string Texto { get; set; }
		public DateTime DataEnvio { get; set; }
		public bool Lida { get; set; }
		public DateTime? DataLeitura { get; set; }
		public TipoCaixaMensagem TipoCaixaMensagem { get; set; }
		public int? CodUsuariosDestinatario { get; set; }
		public int CodUsuariosRemetente { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios_Destinatario { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios_Remetente { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db = null)
		{
			// Both fields are set before the base Validar runs, so its checks see this operation
			// and this context. When db is omitted, they run with a null _db.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
