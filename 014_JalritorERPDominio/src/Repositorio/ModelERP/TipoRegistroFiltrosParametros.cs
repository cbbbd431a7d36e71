/*
 * Tells whether a stored entry is a filter or a parameter.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoRegistroFiltrosParametros
    {
        [Description("Filtro")]
        Filtro = 1,
        [Description("Parâmetro")]
        Parametro = 2
    }
}
