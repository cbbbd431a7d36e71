namespace Jalritor.Boleto.Cobranca.Retorno.Entidades
{
    /// <summary>
    /// Which date a return's fee is posted on (MV_FiltrosParametros.TipoDataLancamentoTarifa): 2
    /// posts it on the credit date; any other value on the slip's payment date.
    /// </summary>
    public enum TipoDataLancamentoTarifa
    {
        DataCrédito = 2
    }
}
