/*
 * Links one price-table assignment rule to one product price type, so a rule can apply to several
 * price types through several rows. Both keys are required, and Validar forwards the operation
 * kind and context to the base class.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodProdutosPrecosTipos { get; set; }
		public int CodRegrasAtribuicaoTabelasPreco { get; set; }

		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
		public virtual TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Order matters here: the inherited Validar reads _tipoDeValidacao and _db, so both
			// must hold this call's values before it runs.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
