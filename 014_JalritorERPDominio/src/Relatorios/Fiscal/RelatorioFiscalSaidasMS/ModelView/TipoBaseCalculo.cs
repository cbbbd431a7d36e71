using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS.ModelView
{
    /// <summary>
    /// Enumerador do tipo de base de calculo
    /// </summary>
    public enum TipoBaseCalculo
    {
        /// <summary>
        /// The member name BaseResuzida is referenced as spelled.
        /// </summary>
        [Description("Sem ICMS")]
        SemICMS = 0,
        [Description("Base Cheia")]
        BaseCheia = 1,
        [Description("Base Reduzida")]
        BaseResuzida = 2
    }
}
