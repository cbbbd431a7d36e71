/*
 * Cancellation body holding the cancel type and the SIGEN movement id to cancel.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Notas.Model
{
    internal class NotaCancelar
    {
        public string TpCancelamento { get; set; }
        public int IdAgrotoxicoMovimentacaoCancelar { get; set; }
    }
}
