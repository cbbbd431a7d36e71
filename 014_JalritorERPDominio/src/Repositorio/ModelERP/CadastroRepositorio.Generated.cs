/*
 * Entity classes for order-service attachments, interactions and types, order payment methods,
 * stock-outs and pre-sale price settings; each class only holds properties and has no behaviour.
 * Scalar Cod* integers hold foreign-key values, while the virtual properties expose the related
 * entities, so related data can be reached by key or by navigation. Constructors either do nothing
 * or create empty collection sets, so callers can add related rows to a new instance without a
 * null check. Nullable scalar types let a column hold no value, which stays distinct from zero or
 * false.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	#region TAB_OrdensServicosNewArquivos
	public class TAB_OrdensServicosNewArquivos
	{
		public TAB_OrdensServicosNewArquivos() { }

		/// <summary>
		/// DatabaseGeneratedOption.None tells Entity Framework the database will not produce this
		/// key, so the application must assign a unique Cod before inserting; if it is never set,
		/// every new row would use 0.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Schema.DatabaseGenerated(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.None)]
		public int Cod { get; set; }
		public int? CodOrdensServicosNew { get; set; }
		public int? CodUsuarios { get; set; }
		public string Titulo { get; set; }
		public string NomeArquivo { get; set; }
		/// <summary>
		/// Virtual, so Entity Framework can override the property, for example to load the related
		/// order service lazily.
		/// </summary>
		public virtual TAB_OrdensServicosNew TAB_OrdensServicosNew { get; set; }
	}
	#endregion
	#region TAB_OrdensServicosNewInteracoes
	public class TAB_OrdensServicosNewInteracoes
	{
		public TAB_OrdensServicosNewInteracoes() { }

		public int Cod { get; set; }
		public int? CodUsuarios { get; set; }
		public int? CodOrdensServicosNew { get; set; }
		public int? CodOrdensServicosNewStatus { get; set; }
		public DateTime? Data { get; set; }
		public string Texto { get; set; }
		public virtual TAB_OrdensServicosNew TAB_OrdensServicosNew { get; set; }
		public virtual TAB_OrdensServicosNewStatus TAB_OrdensServicosNewStatus { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
	#endregion
	#region TAB_OrdensServicosNewTipos
	public class TAB_OrdensServicosNewTipos
	{
		/// <summary>
		/// Each collection gets its own empty HashSet, so the two TAB_AurynConfiguracoes
		/// navigations never share one set, and adding to one leaves the other unchanged.
		/// </summary>
		public TAB_OrdensServicosNewTipos()
		{
			this.TAB_AurynConfiguracoes = new HashSet<TAB_AurynConfiguracoes>();
			this.TAB_AurynConfiguracoesFotos = new HashSet<TAB_AurynConfiguracoes>();
			this.TAB_SigiConfiguracoes = new HashSet<TAB_SigiConfiguracoes>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }
		public virtual ICollection<TAB_AurynConfiguracoes> TAB_AurynConfiguracoes { get; set; }
		public virtual ICollection<TAB_AurynConfiguracoes> TAB_AurynConfiguracoesFotos { get; set; }
		public virtual ICollection<TAB_SigiConfiguracoes> TAB_SigiConfiguracoes { get; set; }
	}
	#endregion
	#region TAB_PedidosFormasPagamento
	public class TAB_PedidosFormasPagamento
	{
		public TAB_PedidosFormasPagamento()
		{
			this.TAB_FinanceiroAdiantamentosFormasPagamento = new HashSet<TAB_FinanceiroAdiantamentosFormasPagamento>();
		}

		/// <summary>
		/// As on the attachment entity, cod must be supplied by the application rather than
		/// generated by the database.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Schema.DatabaseGenerated(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.None)]
		public int cod { get; set; }
		/// <summary>
		/// These byte? codes are small numbers whose meanings are not defined in this class; null
		/// means no value was recorded.
		/// </summary>
		public byte? BoletoEmissor { get; set; }
		public byte? BoletoProtesto { get; set; }
		public byte? BoletoRegistro { get; set; }
		public byte? ParcelaCartao { get; set; }
		public byte? Tipo { get; set; }
		public byte? TipoCartao { get; set; }
		public byte? TotalParcelasCartao { get; set; }
		public DateTime? Data { get; set; }
		/// <summary>
		/// Amounts use decimal? so values stay exact in base ten, and a missing amount stays null
		/// instead of becoming 0.
		/// </summary>
		public decimal? BoletoAbatimento { get; set; }
		public decimal? BoletoJuros { get; set; }
		public decimal? BoletoMulta { get; set; }
		public decimal? BoletoTaxa { get; set; }
		public decimal? valor { get; set; }
		public int? codBancos { get; set; }
		public int? codBandeirasCartao { get; set; }
		public int? CodClientesAvalista { get; set; }
		public int? CodCondicoesPagamentos { get; set; }
		public int? CodFinanceiroTitulos { get; set; }
		public int? CodMeiosPagamentos { get; set; }
		public int? CodPedidos { get; set; }
		public int? CodUsuarios { get; set; }
		public int? CreditoCodFinanceiroTitulos { get; set; }
		public string BoletoCarteira { get; set; }
		public string ChequeBanco { get; set; }
		public string ChequeNumero { get; set; }
		public string ChequeTitular { get; set; }
		public string IDTransacaoCartao { get; set; }
		public string NSUCartao { get; set; }
		public string Observacao { get; set; }
		public string ObservacaoFinanceiraParcela { get; set; }
		public byte? TipoCheque { get; set; }
		public string IDTransacaoPix { get; set; }
		public string PixCopiaCola { get; set; }
		public DateTime? DataExpiracaoPix { get; set; }
		/// <summary>
		/// Nullable, so null, true and false are three separate states: a payment can be confirmed,
		/// not confirmed, or not yet recorded either way.
		/// </summary>
		public bool? PixConfirmado { get; set; }
		public virtual TAB_Bancos TAB_Bancos { get; set; }
		public virtual TAB_Pedidos TAB_Pedidos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_FinanceiroAdiantamentosFormasPagamento> TAB_FinanceiroAdiantamentosFormasPagamento { get; set; }
	}
	#endregion
	#region TAB_PedidosRupturas
	public class TAB_PedidosRupturas
	{
		public TAB_PedidosRupturas() { }

		public int Cod { get; set; }
		public int? CodPedidos { get; set; }
		public int? CodProdutos { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? ValorUnitario { get; set; }
		public int? CodProdutosPrecosTipos { get; set; }
		/// <summary>
		/// Both flags are bool?, so readers must treat null separately from false; for example,
		/// Inativo == true is false for a null value.
		/// </summary>
		public bool? Inativo { get; set; }
		public decimal? PrecoTabela { get; set; }
		public bool? AdicionadoPedidos { get; set; }
		public int? CodClientesPrecosEspecifico { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Pedidos TAB_Pedidos { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
	}
	#endregion
	#region TAB_PreVendaConfiguradorPrecos
	public class TAB_PreVendaConfiguradorPrecos
	{
		public int? CodEmpresas { get; set; }
		public int? CodTabelaPreco1 { get; set; }
		public int? CodTabelaPreco2 { get; set; }
		public int? CodTabelaPreco3 { get; set; }
		public int? CodTabelaPreco4 { get; set; }
		public int? CodTabelaPreco5 { get; set; }
		public int? CodTabelaPreco6 { get; set; }
		public int? CodTabelaPreco7 { get; set; }
		public int? CodTabelaPrecoMinimo { get; set; }
		public int Cod { get; set; }
		/// <summary>
		/// Unlike the other price table codes this one is non-nullable, so an instance that never
		/// sets it holds 0 rather than null.
		/// </summary>
		public int CodTabelaPrecoInclusaoAutomaticaProdutos { get; set; }

		public TAB_PreVendaConfiguradorPrecos() { }
	}
	#endregion
}
