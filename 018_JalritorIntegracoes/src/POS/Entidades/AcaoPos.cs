using System.ComponentModel;

namespace Jalritor.Integracoes.POS.Entidades
{
    /// <summary>
    /// What the checkout's terminal dialog asks the terminal to do.
    /// </summary>
    public enum AcaoPos
    {
        [Description("Solicitar pagamento")]
        SolicitarPagamento = 0
    }
}
