/*
 * Links one price-table assignment rule to one client category, one row per category the rule
 * covers. Both keys are required. Validar passes the operation kind and context to the base checks
 * before running them.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodRegrasAtribuicaoTabelasPreco { get; set; }
		public int CodClientesCategoria { get; set; }

		public virtual TAB_ClientesCategoria TAB_ClientesCategoria { get; set; }
		public virtual TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// The kind and context go into inherited fields before Validar() runs, because that
			// overload takes no parameters.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
