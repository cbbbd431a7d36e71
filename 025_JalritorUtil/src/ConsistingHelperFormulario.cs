/*
 * Enumerations for form behaviour: which modal dialog to open, how royalty credits are settled,
 * and how order items are sorted, with Description text for display.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum AbreModal
    {
        NaoAbrir,
        Confirmacao,
        BancosClientes,
        LiberacaoLimiteCredito,
        LiberacaoCancelamentoExclusaoVenda,
        LiberacaoPrecoMinimo,
        LiberacaoClienteDevedor
    }

    /// <summary>
    /// There are no explicit values, so NaoBaixar is 0, ViaRomaneio 1 and ViaAutorizacaoFaturamento
    /// 2 by position.
    /// </summary>
    public enum BaixarCreditodeRoyaltiesAutomaticamente
    {
        [Description("Não Baixar")]
        NaoBaixar,
        [Description("Via Romaneio")]
        ViaRomaneio,
        [Description("Via Autorização de Faturamento")]
        ViaAutorizacaoFaturamento,
    }

    public enum OrdemItensPedidosPrevendaOS
    {
        [Description("Inserção Topo")]
        InsercaoTopo = 0,
        [Description("Inserção Base")]
        InsercaoBase = 1,
        [Description("Alfabética")]
        Alfabetica = 2,
        [Description("Referência")]
        Referencia = 3,
        [Description("Marca")]
        Marca = 4,
        [Description("Local de Estoque")]
        LocalEstoque = 5
    }
}
