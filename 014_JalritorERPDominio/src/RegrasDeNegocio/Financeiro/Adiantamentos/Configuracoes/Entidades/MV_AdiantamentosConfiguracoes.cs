using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes.Entidades
{
    /// <summary>
    /// One advance-payment setting (TAB_FinanceiroAdiantamentosConfiguracoes) as the grid lists it
    /// and the form saves it: for an operation (and, for orders, an order type) and a payment
    /// form, the due days, the title situation, the document types and the cost centre of the
    /// advance it generates.
    /// </summary>
    public class MV_AdiantamentosConfiguracoes
    {
        public int Cod { get; set; }
        public AdiantamentosTipoOperacao TipoOperacao { get; set; }
        public AdiantamentosTipoPedido? TipoPedido { get; set; }
        public int FormaPagamento { get; set; }
        public int DiasAteVencimento { get; set; }
        public int CodFinanceiroTitulosSituacao { get; set; }
        public int CodFinanceiroTipoDocumentos { get; set; }
        public int CodFinanceiroTipoDocumentosFormaPagamento { get; set; }
        public int? CodCentrosCusto { get; set; }
        public int? CodSubCentrosCusto { get; set; }
    }
}
