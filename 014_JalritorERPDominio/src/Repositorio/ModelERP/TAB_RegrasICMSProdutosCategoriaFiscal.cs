/*
 * Links one ICMS rule to one product fiscal category, so a rule can cover several categories
 * through separate rows. Both keys are non-nullable. Validar passes the operation kind and context
 * to the base checks.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasICMSProdutosCategoriaFiscal : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodRegrasICMS { get; set; }
		public int CodProdutosCategoriaFiscal { get; set; }

		public virtual TAB_ProdutosCategoriaFiscal TAB_ProdutosCategoriaFiscal { get; set; }
		public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// These must be assigned first; the parameterless Validar has no other way to learn
			// this call's kind and context.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
