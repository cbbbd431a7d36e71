/*
 * Entity Framework entity for a sales order header, holding customer, employee and company keys,
 * dates, freight, payment and card data, logistics, totals, e-commerce integration and audit
 * fields. Child rows for payment forms, negotiation history, items, pre-sales, stockouts and files
 * hang off it as virtual collections. It performs no calculation or validation, so every total,
 * status and flag is stored just as the writing code sets it.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity.Spatial;
    
    public class TAB_Pedidos
    {
        /// <summary>
        /// Five of the six child collections start as empty HashSets, so a new order can take
        /// children at once. TAB_PedidosArquivos is not set here and stays null on a new instance
        /// until it is assigned or loaded by EF.
        /// </summary>
        public TAB_Pedidos()
        {
            TAB_PedidosFormasPagamento = new HashSet<TAB_PedidosFormasPagamento>();
            TAB_PedidosHistoricoNegociacao = new HashSet<TAB_PedidosHistoricoNegociacao>();
            TAB_PedidosItens = new HashSet<TAB_PedidosItens>();
            TAB_PedidosPreVenda = new HashSet<TAB_PedidosPreVenda>();
            TAB_PedidosRupturas = new HashSet<TAB_PedidosRupturas>();
        }
    
        /// <summary>
        /// Cod is not generated by the database, so the caller must assign a unique value before
        /// the order is inserted.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.None)]
        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public Nullable<int> CodClientesVisitas { get; set; }
        public Nullable<int> CodFuncionarios { get; set; }
        public string Tipo { get; set; }
        /// <summary>
        /// Status is a nullable int and Situacao a string, and the class links neither to the
        /// other.
        /// </summary>
        public Nullable<int> Status { get; set; }
        public string Situacao { get; set; }
        public Nullable<System.DateTime> Data { get; set; }
        public Nullable<long> Numero { get; set; }
        public Nullable<int> CodNaturezaOperacao { get; set; }
        public Nullable<int> CodTransportador { get; set; }
        public Nullable<decimal> Desconto { get; set; }
        public Nullable<decimal> DescontoPercentual { get; set; }
        public Nullable<decimal> ValorFrete { get; set; }
        public Nullable<int> FormasPagamento { get; set; }
        public Nullable<int> CodCondicoes { get; set; }
        public Nullable<int> CodBancos { get; set; }
        public string Observacoes { get; set; }
        public Nullable<int> CodECommerce { get; set; }
        public string IntegracaoID { get; set; }
        public Nullable<int> CodMobile { get; set; }
        public string GUID { get; set; }
        /// <summary>
        /// Descontos sits alongside Desconto and DescontoPercentual, and Acrescimos alongside
        /// Acrescimo, as separate columns, and nothing here keeps them in step.
        /// </summary>
        public Nullable<decimal> Descontos { get; set; }
        public string NumeroOrigem { get; set; }
        /// <summary>
        /// TipoFrete is a nullable enum that EF stores as its underlying integer, and null means no
        /// freight mode was recorded.
        /// </summary>
        public Nullable<Jalritor.Util.ModalidadeDeFrete> TipoFrete { get; set; }
        public Nullable<bool> IntegradoECommerce { get; set; }
        public Nullable<int> CodClientesEnderecos { get; set; }
        public string Texto { get; set; }
        public Nullable<int> FormasEnvio { get; set; }
        /// <summary>
        /// ValorTotalProdutos and ValorLiquido are stored values, not computed from items,
        /// discounts or freight, so they can differ from the child rows unless they are updated
        /// together.
        /// </summary>
        public Nullable<decimal> ValorTotalProdutos { get; set; }
        public Nullable<decimal> ValorLiquido { get; set; }
        public Nullable<decimal> Acrescimo { get; set; }
        public Nullable<bool> CodigoRastreioIntegradoEcommerce { get; set; }
        public string PontoReferencia { get; set; }
        public Nullable<System.DateTime> DataEntrega { get; set; }
        /// <summary>
        /// Fechado, TipoEntrega, TipoCartao and ParcelasCartao are bytes, which limits them to 0
        /// through 255.
        /// </summary>
        public Nullable<byte> Fechado { get; set; }
        public Nullable<System.DateTime> DataFechamento { get; set; }
        public Nullable<int> CodUsuariosCriacao { get; set; }
        public Nullable<System.DateTime> DataCriacao { get; set; }
        public Nullable<int> CodUsuariosAlteracao { get; set; }
        public Nullable<System.DateTime> DataAlteracao { get; set; }
        public Nullable<System.DateTime> Vencimento { get; set; }
        public Nullable<decimal> Acrescimos { get; set; }
        public Nullable<int> CodClientesInscricoes { get; set; }
        public Nullable<decimal> BaseCalculoComissao { get; set; }
        public Nullable<decimal> Bonus { get; set; }
        public Nullable<int> CodCotacaoPrecos { get; set; }
        public Nullable<decimal> DescontoPontualidadeValor { get; set; }
        public Nullable<decimal> DescontoPontualidadePercentual { get; set; }
        public Nullable<int> QuantidadeVolumes { get; set; }
        public Nullable<int> CodExpedicao { get; set; }
        public string IntervaloDias { get; set; }
        public Nullable<byte> TipoEntrega { get; set; }
        public string PlacaTransportador { get; set; }
        public Nullable<System.DateTime> DataSaida { get; set; }
        /// <summary>
        /// HoraSaida and HoraEmissao are text columns kept apart from DataSaida and Data, and the
        /// class neither combines nor validates them.
        /// </summary>
        public string HoraSaida { get; set; }
        public Nullable<int> CodPedidosStatusLogistica { get; set; }
        public string UFTransportador { get; set; }
        public string DescricaoConsumidorFinal { get; set; }
        /// <summary>
        /// NumeroVolumes is a string while QuantidadeVolumes is an int, and the two are not linked
        /// here.
        /// </summary>
        public string NumeroVolumes { get; set; }
        public Nullable<int> SequenciaEntrega { get; set; }
        public string HoraEmissao { get; set; }
        public string MotivoCancelamento { get; set; }
        public Nullable<decimal> ValorFreteCotacao { get; set; }
        public Nullable<decimal> PesoBruto { get; set; }
        public Nullable<decimal> PesoLiquido { get; set; }
        public Nullable<int> CodFuncionariosAuxiliar { get; set; }
        public Nullable<int> LoteSeparacaoNumero { get; set; }
        public string LoteSeparacaoDescricao { get; set; }
        public string EspecieVolumes { get; set; }
        public string ObservacaoFinanceiroGeral { get; set; }
        public string ObservacoesAdicionais { get; set; }
        public Nullable<int> CodContratosModelos { get; set; }
        public Nullable<int> CodCentrosCusto { get; set; }
        public Nullable<int> CodSubCentrosCusto { get; set; }
        public Nullable<int> CodClientesCanal { get; set; }
        public Nullable<int> CodAtividadesNew { get; set; }
        public Nullable<int> CodBandeirasCartao { get; set; }
        public Nullable<byte> TipoCartao { get; set; }
        public Nullable<byte> ParcelasCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        /// <summary>
        /// These nullable bools have three states, true, false and null, and null is a value of its
        /// own, distinct from false.
        /// </summary>
        public Nullable<bool> ConfirmouRecebimento { get; set; }
        public Nullable<bool> ClienteDevedorLiberado { get; set; }
        public Nullable<bool> LimiteCreditoClienteLiberado { get; set; }
        public Nullable<System.DateTime> DataUltimaIntegracao { get; set; }
        public string CNPJIntermediador { get; set; }
        public string IdentificacaoCadastroIntermediador { get; set; }
    
        /// <summary>
        /// Virtual collections allow EF6 lazy loading of the order's child rows when proxies are
        /// enabled.
        /// </summary>
        public virtual ICollection<TAB_PedidosArquivos> TAB_PedidosArquivos { get; set; }
        public virtual ICollection<TAB_PedidosFormasPagamento> TAB_PedidosFormasPagamento { get; set; }
        public virtual ICollection<TAB_PedidosHistoricoNegociacao> TAB_PedidosHistoricoNegociacao { get; set; }
        public virtual ICollection<TAB_PedidosItens> TAB_PedidosItens { get; set; }
        public virtual ICollection<TAB_PedidosPreVenda> TAB_PedidosPreVenda { get; set; }
        public virtual ICollection<TAB_PedidosRupturas> TAB_PedidosRupturas { get; set; }
    }
}
