using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador do alinhamento de colunas das consultas SQL
    /// </summary>
    public enum AlinhamentoColunaSQLConsulta
    {
        /// <summary>
        /// Horizontal alignment of a column in the SQL query output.
        /// </summary>
        [Description("Esquerda")]
        Esquerda = 1,
        [Description("Centro")]
        Centro = 2,
        [Description("Direita")]
        Direita = 3
    }
}
