using System.ComponentModel;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// Payment intermediary a bank account works through; zero means none is used. The ERP stores
    /// the number with the bank, so members keep their values.
    /// </summary>
    public enum TipoDeIntermediadorPagamento
    {
        [Description("Não utiliza")]
        NaoUtiliza = 0,
        [Description("PulsarPay")]
        PulsarPay = 1,
        [Description("ModoBank")]
        ModoBank = 2,
        [Description("Finnet")]
        Finnet = 3
    }
}
