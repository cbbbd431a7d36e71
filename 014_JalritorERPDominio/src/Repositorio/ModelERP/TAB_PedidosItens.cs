/*
 * Order item entity. It holds pricing (unit, table and flex prices, discount), ordered and
 * delivered quantities, and ICMS, ICMS-ST, FCP-ST and IPI rates with their bases and values. It
 * also carries dimensions and keys to the order, formulation, ICMS and promotion rules, product,
 * equipment and diagnosis. Sibling parts add promotion and crop fields, and the constructor starts
 * the four child sets empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PedidosItens
	{
		public TAB_PedidosItens()
		{
			this.TAB_PedidosItensComponentes = new HashSet<TAB_PedidosItensComponentes>();
			this.TAB_PedidosItensFasesObra = new HashSet<TAB_PedidosItensFasesObra>();
			this.TAB_PedidosItensLote = new HashSet<TAB_PedidosItensLote>();
			this.TAB_ProducoesPedidosItens = new HashSet<TAB_ProducoesPedidosItens>();
		}

		public int Cod { get; set; }
		public decimal? ValorUnidade { get; set; }
		public decimal? PrecoTabela { get; set; }
		public decimal? PrecoTabelaFlex { get; set; }
		public decimal? Quantidade { get; set; }
		/// <summary>
		/// Quantities and values are nullable, and lifted arithmetic gives null when a side is
		/// null: for example, 10 - null is null. Differences and sums therefore use ?? 0 on each
		/// term.
		/// </summary>
		public decimal? QuantidadeEntregue { get; set; }
		public decimal? ValorTotal { get; set; }
		public decimal? PercentualDesconto { get; set; }
		public decimal? AliquotaICMS { get; set; }
		public decimal? ValorBaseCalculoICMS { get; set; }
		public decimal? ValorICMS { get; set; }
		public decimal? AliquotaICMSST { get; set; }
		public decimal? ValorBaseCalculoICMST { get; set; }
		public decimal? ValorICMSST { get; set; }
		public decimal? AliquotaICMSFCPST { get; set; }
		public decimal? ValorBaseCalculoICMSFCPST { get; set; }
		public decimal? ValorICMSFCPST { get; set; }
		/// <summary>
		/// Stored next to the ST rate and base; nothing in this type computes ICMS-ST from it.
		/// </summary>
		public decimal? MVA { get; set; }
		public decimal? AliquotaIPI { get; set; }
		public decimal? ValorBaseCalculoIPI { get; set; }
		public decimal? ValorIPI { get; set; }
		public decimal? ValorDescontoUnitarioRegraPromocao { get; set; }
		public decimal? Altura { get; set; }
		public decimal? Largura { get; set; }
		public decimal? Comprimento { get; set; }
		public decimal? QuantidadeMedidas { get; set; }
		public int? CodPedidos { get; set; }
		public int? CodRegrasICMS { get; set; }
		public int? CodUsuarios { get; set; }
		/// <summary>
		/// CodProdutosFormulacoes and Item are plain ints, so they always hold a value, which is 0
		/// if never set. The order, product and rule keys are nullable.
		/// </summary>
		public int CodProdutosFormulacoes { get; set; }
		public int? CodRegrasPromocoes { get; set; }
		public int? CodProdutos { get; set; }
		public int? CodEquipamentos { get; set; }
		public int? CodReceitaDiagnosticos { get; set; }
		public int Item { get; set; }

		public virtual TAB_Pedidos TAB_Pedidos { get; set; }
		public virtual TAB_ProdutosFormulacoes TAB_ProdutosFormulacoes { get; set; }
		/// <summary>
		/// The product navigation is typed TAB_Produtos but is not named after its type, so its key
		/// comes from the mapping and not from EF's naming convention.
		/// </summary>
		public virtual TAB_Produtos TAB_ProdutosKitPai { get; set; }
		public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }
		/// <summary>
		/// Two promotion rule navigations share one type and must be mapped apart.
		/// CodRegrasPromocoesItemSemSaldo, which sits in a sibling part, is the second key of this
		/// type.
		/// </summary>
		public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes { get; set; }
		public virtual TAB_RegrasPromocoes TAB_RegrasPromocoes_ItemSemSaldo { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		/// <summary>
		/// Equipment is an entity of the agrochemical model namespace.
		/// </summary>
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_Equipamentos agrotoxico_TAB_Equipamentos { get; set; }
		public virtual ICollection<TAB_PedidosItensComponentes> TAB_PedidosItensComponentes { get; set; }
		public virtual ICollection<TAB_PedidosItensFasesObra> TAB_PedidosItensFasesObra { get; set; }
		public virtual ICollection<TAB_PedidosItensLote> TAB_PedidosItensLote { get; set; }
		public virtual ICollection<TAB_ProducoesPedidosItens> TAB_ProducoesPedidosItens { get; set; }
	}
}
