/*
 * Key of a cost centre and the tables that point at it: companies, sub-centres, customer vehicles,
 * foreign-trade expenses, contracts, advance settings, TAB_NotasCentrosCusto rows and purchase
 * requisitions. Its description and its IEntidade role come from the other partial parts.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_CentrosCusto
	{
		/// <summary>
		/// Every collection starts empty, so children can be attached to a new cost centre before
		/// saving.
		/// </summary>
		public TAB_CentrosCusto()
		{
			this.TAB_CentrosCustoEmpresas = new HashSet<TAB_CentrosCustoEmpresas>();
			this.TAB_CentrosCustoSubCentrosCusto = new HashSet<TAB_CentrosCustoSubCentrosCusto>();
			this.TAB_ClientesVeiculos = new HashSet<TAB_ClientesVeiculos>();
			this.TAB_ComexDespesas = new HashSet<TAB_ComexDespesas>();
			this.TAB_Contratos_CentrosCusto = new HashSet<TAB_Contratos>();
			this.TAB_FinanceiroAdiantamentosConfiguracoes = new HashSet<TAB_FinanceiroAdiantamentosConfiguracoes>();
			this.TAB_NotasCentrosCusto = new HashSet<TAB_NotasCentrosCusto>();
			this.TAB_RequisicoesCompras = new HashSet<TAB_RequisicoesCompras>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_CentrosCustoEmpresas> TAB_CentrosCustoEmpresas { get; set; }
		public virtual ICollection<TAB_CentrosCustoSubCentrosCusto> TAB_CentrosCustoSubCentrosCusto { get; set; }
		public virtual ICollection<TAB_ClientesVeiculos> TAB_ClientesVeiculos { get; set; }
		public virtual ICollection<TAB_ComexDespesas> TAB_ComexDespesas { get; set; }
		/// <summary>
		/// Unlike the other collections, its name differs from its element type; code and mappings
		/// refer to it by this name.
		/// </summary>
		public virtual ICollection<TAB_Contratos> TAB_Contratos_CentrosCusto { get; set; }
		public virtual ICollection<TAB_FinanceiroAdiantamentosConfiguracoes> TAB_FinanceiroAdiantamentosConfiguracoes { get; set; }
		public virtual ICollection<TAB_NotasCentrosCusto> TAB_NotasCentrosCusto { get; set; }
		public virtual ICollection<TAB_RequisicoesCompras> TAB_RequisicoesCompras { get; set; }
	}
}
