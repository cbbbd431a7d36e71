using System.ComponentModel;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// Whether a transfer goes to an account of the same holder or of another one (the customer's
    /// bank details).
    /// </summary>
    public enum TipoDeTransferencia
    {
        [Description("Transferência de mesma titularidade")]
        TransferenciaMesmaTitularidade = 1,
        [Description("Transferência de outra titularidade")]
        TransferenciaOutraTitularidade = 2
    }
}
