using System.ComponentModel;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// State of a transfer at the intermediary.
    /// </summary>
    public enum StatusTransferencia
    {
        [Description("Pendente")]
        Pendente = 0,
        [Description("Finalizado")]
        Finalizado = 1
    }
}
