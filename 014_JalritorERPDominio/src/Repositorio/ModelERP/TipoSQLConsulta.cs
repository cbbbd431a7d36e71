/*
 * Data type of an SQL query field or parameter: text, number or date.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoSQLConsulta
    {
        [Description("Texto")]
        Texto = 1,
        [Description("Número")]
        Numero = 2,
        [Description("Data")]
        Data = 3
    }
}
