using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador do formato da célula no excel da data retornada na consulta SQL
    /// </summary>
    public enum FormatoDataSQLConsulta
    {
        /// <summary>
        /// The caption is the Excel date format string itself, so changing it changes the cell
        /// format.
        /// </summary>
        [Description("dd/MM/yyyy")]
        Data = 1,
        [Description("dd/MM/yyyy HH:mm")]
        DataHora = 2
    }
}
