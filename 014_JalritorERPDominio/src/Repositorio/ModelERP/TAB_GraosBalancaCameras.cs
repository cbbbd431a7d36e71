/*
 * Holds a camera attached to a grain scale, with its integration kind, capture moment, address,
 * login and the TAB_RomaneiosImagens rows tied to it; Validar runs EntidadeRN's checks.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GraosBalancaCameras : EntidadeRN
	{
		public TAB_GraosBalancaCameras()
		{
			this.TAB_RomaneiosImagens = new HashSet<TAB_RomaneiosImagens>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }
		public Jalritor.Integracoes.Cameras.Entidades.TipoIntegracaoCamera TipoIntegracaoCamera { get; set; }
		public MomentoCapturaCameras MomentoCaptura { get; set; }
		public string Endereco { get; set; }
		public string Usuario { get; set; }
		public string Senha { get; set; }
		/// <summary>
		/// Non-nullable, so every camera belongs to exactly one scale.
		/// </summary>
		public int CodGraosBalanca { get; set; }

		public virtual TAB_GraosBalanca TAB_GraosBalanca { get; set; }
		public virtual ICollection<TAB_RomaneiosImagens> TAB_RomaneiosImagens { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db = null)
		{
			// db is optional and defaults to null, which is stored in _db as given; a later call
			// overwrites both fields before Validar() runs.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
