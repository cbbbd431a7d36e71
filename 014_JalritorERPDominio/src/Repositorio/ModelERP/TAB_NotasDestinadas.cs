/*
 * Entity for a note addressed to the company, holding the issuer, NFe key, number, XML, status and
 * document status. It derives from EntidadeRN to reuse its validation flow.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NotasDestinadas : EntidadeRN
	{
		public int Cod { get; set; }
		public decimal ValorTotal { get; set; }
		public int CodEmpresas { get; set; }
		public string NFeID { get; set; }
		public int Numero { get; set; }
		public DateTime DataEmissao { get; set; }
		public string Emitente { get; set; }
		public string EmitenteCNPJ { get; set; }
		public string XMLNFe { get; set; }
		public string Situacao { get; set; }
		public StatusDocumento StatusDocumento { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// The operation type and context are stored first, so the parameterless Validar and
			// the checks it triggers can read both.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
