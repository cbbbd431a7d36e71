using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de Forma de Pagamento do Adiantamento
    /// </summary>
    public enum AdiantamentosFormaPagamento
    {
        /// <summary>
        /// The values 5 and 99 are not consecutive, so they must be stored exactly as declared.
        /// </summary>
        [Description("A Prazo")]
        APrazo = 5,

        [Description("Pix")]
        Pix = 99,
    }
}
