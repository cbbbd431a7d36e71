using System.ComponentModel;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// Direction of a wallet transaction, by the transaction type id the intermediary answers with.
    /// </summary>
    public enum TipoDeOperacao
    {
        [Description("Crédito")]
        Credito = 1,
        [Description("Débito")]
        Debito = 2
    }
}
