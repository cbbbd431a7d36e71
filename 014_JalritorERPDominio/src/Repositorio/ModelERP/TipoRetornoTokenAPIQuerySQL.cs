/*
 * Whether an API token's SQL query returns a list (0, the default) or a single record.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoRetornoTokenAPIQuerySQL
    {
        [Description("Lista")]
        Lista = 0,
        [Description("Registro Único")]
        RegistroUnico = 1
    }
}
