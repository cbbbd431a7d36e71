namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Tabela de financeiro adiantamentos formas de pagamento.
    /// </summary>
    public class TAB_FinanceiroAdiantamentosFormasPagamento
    {
        #region Construtores

        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="TAB_FinanceiroAdiantamentosFormasPagamento"/>.
        /// </summary>
        public TAB_FinanceiroAdiantamentosFormasPagamento()
        {
            // The title collection starts empty so titles generated from this advance can be added
            // before it is saved, and code reading it never meets null on a new instance. Entity
            // Framework fills or replaces it with the tracked titles when the record is loaded.
            // Tipo, Data and Valor are not nullable, so a record built without setting them
            // carries zero, DateTime.MinValue and zero rather than an empty marker. TransacaoTEF,
            // TEFConfirmado and PixConfirmado are nullable booleans, so null is a third state that
            // differs from false and must be handled on its own. TEFDataTransacao and
            // TEFHoraTransacao hold date and time apart, with the time as text, so the two must be
            // read together. The links to the order payment and the pre-sale payment are both
            // optional, so a record may have either one, both or neither.
            this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
        }

        #endregion Construtores

        #region Propriedades

        /// <summary>
        /// Obtém ou define o código do forma de pagamento.
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Obtém ou define o código do usário.
        /// </summary>
        public int? CodUsuarios { get; set; }

        /// <summary>
        /// Obtém ou define o código do adiantamento.
        /// </summary>
        public int? CodFinanceiroAdiantamentos { get; set; }

        /// <summary>
        /// Obtém ou define o tipo da forma de pagamento.
        /// </summary>
        public short Tipo { get; set; }

        /// <summary>
        /// Obtém ou define a data da forma de pagamento.
        /// </summary>
        public DateTime Data { get; set; }

        /// <summary>
        /// Obtém ou define o valor da forma de pagamento.
        /// </summary>
        public decimal Valor { get; set; }

        /// <summary>
        /// Obtém ou define o código do banco de destinido.
        /// </summary>
        public int? CodBancos { get; set; }

        /// <summary>
        /// Obtém ou define o código da bandeira do cartão.
        /// </summary>
        public int? CodBandeirasCartao { get; set; }

        /// <summary>
        /// Obtém ou define se a transação foi realizada através do TEF 
        /// </summary>
        public bool? TransacaoTEF { get; set; }

        /// <summary>
        /// Obtém ou define se o TEF para essa forma de pagamento foi confirmado ou não.
        /// </summary>
        public bool? TEFConfirmado { get; set; }

        /// <summary>
        /// NSU (Números sequenciais únicos), Cupom gerado pela transação, EC Host para linxtef
        /// </summary>
        public string NSUCartao { get; set; }

        /// <summary>
        /// Obtém ou define o identificador da transação do cartão
        /// </summary>
        public string IDTransacaoCartao { get; set; }

        /// <summary>
        /// Obtém ou define o código da finalização da transação do cartão
        /// </summary>
        public string CodigoFinalizacaoTransacaoCartao { get; set; }

        /// <summary>
        /// Obtém ou define o cartão da adquirente
        /// </summary>
        public string TEFRedeAdquirente { get; set; }

        /// <summary>
        /// Obtém ou define a data da transação efetuada
        /// </summary>
        public DateTime? TEFDataTransacao { get; set; }

        /// <summary>
        /// Obtém ou define a hora da transação realizada
        /// </summary>
        public string TEFHoraTransacao { get; set; }

        /// <summary>
        /// Obtém ou define o identificador da transaçãol realizada através do pix
        /// </summary>
        public string IDTransacaoPix { get; set; }

        /// <summary>
        /// Obtém ou define se o pix foi confirmado
        /// </summary>
        public bool? PixConfirmado { get; set; }

        /// <summary>
        /// Obtém ou define o Pix Copia e Cola 
        /// </summary>
        public string PixCopiaCola { get; set; }

        /// <summary>
        /// Obtém ou define a data de expiração do pix
        /// </summary>
        public DateTime? DataExpiracaoPix { get; set; }

        /// <summary>
        /// Obtém ou define o código da forma de pagamento de pedido gerada no faturamento.
        /// </summary>
        public int? CodPedidosFormasPagamento { get; set; }

        /// <summary>
        /// Obtém ou define o código da forma de pagamento da pré venda em que esse adiantamento foi gerado.
        /// </summary>
        public int? CodPreVendaFormasPagamento { get; set; }

        #endregion

        #region Propriedades de navegação

        /// <summary>
        /// Obtém ou define a referência do adiantamento que contém a forma de pagamento.
        /// </summary>
        public virtual TAB_FinanceiroAdiantamentos TAB_FinanceiroAdiantamentos { get; set; }

        /// <summary>
        /// Obtém ou define a referência do banco de destino.
        /// </summary>
        public virtual TAB_Bancos TAB_Bancos { get; set; }

        /// <summary>
        /// Obtém ou define a referência para a bandeira do cartão.
        /// </summary>
        public virtual TAB_BandeirasCartao TAB_BandeirasCartao { get; set; }

        /// <summary>
        /// Obtém ou define a referência da forma de pagamento do pedido.
        /// </summary>
        public virtual TAB_PedidosFormasPagamento TAB_PedidosFormasPagamento { get; set; }

        /// <summary>
        /// Obtém ou define a referência da forma de pagamento da pré venda.
        /// </summary>
        public virtual TAB_PreVendaFormasPagamento TAB_PreVendaFormasPagamento { get; set; }

        /// <summary>
        /// Obtém ou define a lista de títulos geradas a parir desse adiantamento.
        /// </summary>
        public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }

        #endregion
    }
}
