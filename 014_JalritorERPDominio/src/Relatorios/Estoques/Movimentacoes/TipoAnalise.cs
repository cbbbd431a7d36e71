using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    /// <summary>
    /// Enumerador do tipo de análise
    /// </summary>
    public enum TipoAnalise
    {
        /// <summary>
        /// Zero is Analitica here, the reverse of the CRM project and ICMS ST report enums.
        /// </summary>
        [Description("Analítica")]
        Analitica = 0,
        [Description("Sintética")]
        Sintetica = 1
    }
}
