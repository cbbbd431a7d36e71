/*
 * Payment intermediary choice; NaoUtiliza is the first value and so the default.
 */
namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    public enum IntermediadorPagamento
    {
        NaoUtiliza,
        PulsarPay,
        ModoBank
    }
}
