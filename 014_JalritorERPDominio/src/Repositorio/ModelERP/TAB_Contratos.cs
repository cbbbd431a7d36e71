/*
 * Contract with its contract, billing, commission and royalty values. It has a required company,
 * customer, sector and product, and optional links to a model, an account, cost centres, an
 * adjustment index, a bank, operation natures, a cancellation reason and a second product. The
 * constructor starts all six child collections, including the CRM product list from ModelCRM, as
 * empty sets. A new contract can then take files, billing details, served items, maintenance
 * records, notes and CRM products before it is saved.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Contratos
	{
		public TAB_Contratos()
		{
			this.TAB_ContratosArquivos = new HashSet<TAB_ContratosArquivos>();
			this.TAB_ContratosDetalhesFaturamentoVenda = new HashSet<TAB_ContratosDetalhesFaturamentoVenda>();
			this.TAB_ContratosItensAtendidos = new HashSet<TAB_ContratosItensAtendidos>();
			this.TAB_ContratosManutencoes = new HashSet<TAB_ContratosManutencoes>();
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.crm_TAB_ContratosProdutosCRM = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_ContratosProdutosCRM>();
		}

		public int Cod { get; set; }
		public decimal? ValorContrato { get; set; }
		public decimal? ValorFaturamento { get; set; }
		public decimal? PercentualComissao { get; set; }
		public decimal? ValorRoyalties { get; set; }
		public int? CodContratosModelos { get; set; }
		/// <summary>
		/// CodEmpresas, CodClientes, CodSetores and CodProdutos are non-nullable, so every contract
		/// carries these four links. Each other Cod field here may be null.
		/// </summary>
		public int CodEmpresas { get; set; }
		public int? CodPlanoContas { get; set; }
		public int? CodSubCentrosCusto { get; set; }
		public int? CodCentrosCusto { get; set; }
		public int? CodContratosIndiceReajuste { get; set; }
		public int CodClientes { get; set; }
		public int? CodBancos { get; set; }
		public int? CodNaturezaOperacao { get; set; }
		/// <summary>
		/// The contract holds two operation natures and two products: the plain CodNaturezaOperacao
		/// and CodProdutos, and a separate FaturamentoVenda pair. Each of the four has its own
		/// navigation below, so the two pairs can point to different records.
		/// </summary>
		public int? CodNaturezaOperacaoFaturamentoVenda { get; set; }
		public int CodSetores { get; set; }
		public int? CodMotivosCancelamento { get; set; }
		public int CodProdutos { get; set; }
		public int? CodProdutosFaturamentoVenda { get; set; }

		public virtual TAB_Bancos TAB_Bancos { get; set; }
		public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_ContabilidadePlanoContas TAB_ContabilidadePlanoContas { get; set; }
		public virtual TAB_ContratosIndicesReajuste TAB_ContratosIndicesReajuste { get; set; }
		public virtual TAB_ContratosModelos TAB_ContratosModelos { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Motivos TAB_Motivos { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
		/// <summary>
		/// Second navigation to the same table as TAB_NaturezaOperacao, matched to
		/// CodNaturezaOperacaoFaturamentoVenda. TAB_ProdutosFaturamentoVenda plays the same role
		/// for products.
		/// </summary>
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacaoFaturamentoVenda { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Produtos TAB_ProdutosFaturamentoVenda { get; set; }
		public virtual TAB_Setores TAB_Setores { get; set; }
		public virtual TAB_SubCentrosCusto TAB_SubCentrosCusto { get; set; }
		public virtual ICollection<TAB_ContratosArquivos> TAB_ContratosArquivos { get; set; }
		public virtual ICollection<TAB_ContratosDetalhesFaturamentoVenda> TAB_ContratosDetalhesFaturamentoVenda { get; set; }
		public virtual ICollection<TAB_ContratosItensAtendidos> TAB_ContratosItensAtendidos { get; set; }
		public virtual ICollection<TAB_ContratosManutencoes> TAB_ContratosManutencoes { get; set; }
		/// <summary>
		/// Notes of the contract. A billing detail can also point to one note on its own through
		/// CodNotas.
		/// </summary>
		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_ContratosProdutosCRM> crm_TAB_ContratosProdutosCRM { get; set; }
	}
}
