using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorGeralNCMFundoReformaRS : EntidadeRN
	{
		public int Cod { get; set; }
		public string CST { get; set; }
		public string NCM { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db = null)
		{
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
