/*
 * Declares two enums classifying return kinds and payment barcode kinds.
 */
namespace Jalritor.Boleto.Pagamento.UtilPagamento
{
    public enum TipoRetorno
    {
        Liquidacao,
        Movimentacao
    }

    /// <summary>
    /// Values are fixed at 0 and 1; Description attributes hold display text.
    /// </summary>
    public enum TipoCodigoBarrasPagamento
    {
        [System.ComponentModel.Description("Boleto")]
        Boleto = 0,
        [System.ComponentModel.Description("Concessionárias e Tributos")]
        ConcessionariasTributos = 1,
    }
}
