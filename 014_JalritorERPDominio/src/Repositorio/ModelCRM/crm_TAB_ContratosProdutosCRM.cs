/*
 * Join row between an ERP contract and a CRM product: CodContratos and CodProdutos hold the two
 * codes, and each has its own navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ContratosProdutosCRM
	{
		public int Cod { get; set; }
		public int CodContratos { get; set; }
		public int CodProdutos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Contratos TAB_Contratos { get; set; }
		public virtual crm_TAB_Produtos crm_TAB_Produtos { get; set; }
	}
}
