namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    /// <summary>
    /// Result fields of a card transaction. Everything except TEFConfirmado is kept as a string,
    /// including the date and the hour, which are stored separately and unparsed.
    /// </summary>
    public class MV_TransacaoTEF
    {
        /// <summary>
        /// Número sequencial único para a transação.  Deve ser impresso no comprovante.
        /// </summary>
        public string NSUCartao { get; set; }

        /// <summary>
        /// Número do Cartão Mascarado.
        /// </summary>
        public string IDTransacaoCartao { get; set; }

        /// <summary>
        /// Código de finalização da transação.
        /// </summary>
        public string CodigoFinalizacaoTransacaoCartao { get; set; }

        /// <summary>
        /// Codigo da Rede/Adquirente.
        /// </summary>
        public string TEFRedeAdquirente { get; set; }

        /// <summary>
        /// Comprovante de venda(via cliente).
        /// </summary>
        public string TEFComprovanteCartaoCliente { get; set; }

        /// <summary>
        /// Comprovante de venda(via estabelecimento).
        /// </summary>
        public string TEFComprovanteCartaoEstabelecimento { get; set; }

        /// <summary>
        /// Data da transação.
        /// </summary>
        public string TEFDataTransacao { get; set; }

        /// <summary>
        /// Hora da transação.
        /// </summary>
        public string TEFHoraTransacao { get; set; }

        /// <summary>
        /// Tipo de cartão crédito/débito
        /// </summary>
        public string TipoCartao { get; set; }

        /// <summary>
        /// Cod Bandeira TEF.
        /// </summary>
        public string TEFCodBandeirasCartao { get; set; }

        /// <summary>
        /// Descrição da bandeira do cartão
        /// </summary>
        public string TEFDescricaoBandeira { get; set; }

        /// <summary>
        /// Indica se uma transação está confirmada
        /// </summary>
        public bool TEFConfirmado { get; set; }
    }
}
