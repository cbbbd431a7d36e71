using System.ComponentModel;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    /// <summary>
    /// Whether a card sale of a reconciliation extract was credit or debit.
    /// </summary>
    public enum TipoOperacao
    {
        [Description("Crédito")]
        Credito = 1,
        [Description("Débito")]
        Debito = 2
    }
}
