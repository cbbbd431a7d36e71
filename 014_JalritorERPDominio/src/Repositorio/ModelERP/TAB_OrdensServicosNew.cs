/*
 * Service order entity with discount, freight and optional links to company, customer, bank,
 * nature of operation, payment condition and ECF. It also has child sets for files, checklist
 * objects, interactions and products. Sibling parts add the integration, message, API and stock
 * columns, along with validation, all merged into one partial class.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdensServicosNew
	{
		/// <summary>
		/// The four child sets start empty, so children can be attached to an order built in
		/// memory.
		/// </summary>
		public TAB_OrdensServicosNew()
		{
			this.TAB_OrdensServicosNewArquivos = new HashSet<TAB_OrdensServicosNewArquivos>();
			this.TAB_OrdensServicosNewCheckListObjetos = new HashSet<TAB_OrdensServicosNewCheckListObjetos>();
			this.TAB_OrdensServicosNewInteracoes = new HashSet<TAB_OrdensServicosNewInteracoes>();
			this.TAB_OrdensServicosNewProdutos = new HashSet<TAB_OrdensServicosNewProdutos>();
		}

		public int Cod { get; set; }
		public decimal? ValorDesconto { get; set; }
		public decimal? ValorFrete { get; set; }
		/// <summary>
		/// Both are nullable here, yet ValidarCampos adds an error on insert or update when either
		/// is null or not positive.
		/// </summary>
		public int? CodEmpresas { get; set; }
		public int? CodClientes { get; set; }
		public int? CodBancos { get; set; }
		public int? CodNaturezaOperacao { get; set; }
		public int? CodCondicoes { get; set; }
		public int? CodECF { get; set; }

		public virtual TAB_Bancos TAB_Bancos { get; set; }
		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Condicoes TAB_Condicoes { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelPAF.paf_TAB_ECF TAB_ECF { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewArquivos> TAB_OrdensServicosNewArquivos { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewCheckListObjetos> TAB_OrdensServicosNewCheckListObjetos { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewInteracoes> TAB_OrdensServicosNewInteracoes { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewProdutos> TAB_OrdensServicosNewProdutos { get; set; }
	}
}
