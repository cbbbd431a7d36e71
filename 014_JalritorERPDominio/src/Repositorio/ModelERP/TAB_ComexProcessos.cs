/*
 * Generated half of the import process entity, the hub of the Comex model. It holds the process's
 * cost amounts (freight, DI value and fee, DA value, nationalisation) and the parties, ports,
 * company, operation nature and status it points to. It also holds the child rows that point back
 * to it: storage, containers, products, documents, expenses, payments, apportionment, financial
 * titles, invoices and invoice items. The gerencial part adds the numbers and dates.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessos
	{
		/// <summary>
		/// All ten child collections start as empty sets, so a new process can take children before
		/// it is saved without null checks.
		/// </summary>
		public TAB_ComexProcessos()
		{
			this.TAB_ComexProcessosArmazenagem = new HashSet<TAB_ComexProcessosArmazenagem>();
			this.TAB_ComexProcessosContainer = new HashSet<TAB_ComexProcessosContainer>();
			this.TAB_ComexProcessosDespesasProdutosRateio = new HashSet<TAB_ComexProcessosDespesasProdutosRateio>();
			this.TAB_ComexProcessosDocumentos = new HashSet<TAB_ComexProcessosDocumentos>();
			this.TAB_ComexProcessosFinanceiroDespesas = new HashSet<TAB_ComexProcessosFinanceiroDespesas>();
			this.TAB_ComexProcessosFinanceiroPagamentosRecebimentos = new HashSet<TAB_ComexProcessosFinanceiroPagamentosRecebimentos>();
			this.TAB_ComexProcessosProdutos = new HashSet<TAB_ComexProcessosProdutos>();
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.TAB_NotasItens = new HashSet<TAB_NotasItens>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Cost amounts are nullable decimals; under C#'s lifted operators, a sum that includes an
		/// unset one is null, not zero.
		/// </summary>
		public decimal? FreteMaritimo { get; set; }
		public decimal? ValorDI { get; set; }
		public decimal? TaxaDI { get; set; }
		public decimal? ValorDA { get; set; }
		public decimal? Nacionalizacao { get; set; }
		public string Observacoes { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodComexPortosEmbarque { get; set; }
		public int? CodComexPortosChegada { get; set; }
		/// <summary>
		/// Among the links, only the exporter and importer keys are non-nullable ints, so they hold
		/// 0 until set; all the other links are int? and may be null.
		/// </summary>
		public int CodExportador { get; set; }
		public int CodImportador { get; set; }
		public int? CodComprador { get; set; }
		public int? CodAgente { get; set; }
		public int? CodArmador { get; set; }
		public int? CodNaturezaOperacao { get; set; }
		public int? CodComexProcessosStatus { get; set; }

		/// <summary>
		/// Five navigations reach TAB_Clientes; their suffixes repeat the names of the five client
		/// keys above, one each.
		/// </summary>
		public virtual TAB_Clientes TAB_Clientes_CodAgente { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodArmador { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodComprador { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodExportador { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodImportador { get; set; }
		/// <summary>
		/// Arrival and departure each have their own navigation to TAB_ComexPortos, named like
		/// CodComexPortosChegada and CodComexPortosEmbarque.
		/// </summary>
		public virtual TAB_ComexPortos TAB_ComexPortos_Chegada { get; set; }
		public virtual TAB_ComexPortos TAB_ComexPortos_Embarque { get; set; }
		public virtual TAB_ComexProcessosStatus TAB_ComexProcessosStatus { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
		public virtual ICollection<TAB_ComexProcessosArmazenagem> TAB_ComexProcessosArmazenagem { get; set; }
		public virtual ICollection<TAB_ComexProcessosContainer> TAB_ComexProcessosContainer { get; set; }
		public virtual ICollection<TAB_ComexProcessosDespesasProdutosRateio> TAB_ComexProcessosDespesasProdutosRateio { get; set; }
		public virtual ICollection<TAB_ComexProcessosDocumentos> TAB_ComexProcessosDocumentos { get; set; }
		public virtual ICollection<TAB_ComexProcessosFinanceiroDespesas> TAB_ComexProcessosFinanceiroDespesas { get; set; }
		public virtual ICollection<TAB_ComexProcessosFinanceiroPagamentosRecebimentos> TAB_ComexProcessosFinanceiroPagamentosRecebimentos { get; set; }
		public virtual ICollection<TAB_ComexProcessosProdutos> TAB_ComexProcessosProdutos { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<TAB_NotasItens> TAB_NotasItens { get; set; }
	}
}
