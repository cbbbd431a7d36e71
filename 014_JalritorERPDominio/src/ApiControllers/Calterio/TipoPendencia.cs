/*
 * Two kinds of pending work, stock and Z reduction, numbered from 1, so 0 matches none.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    public enum TipoPendencia
    {
        Estoque = 1,
        ReducaoZ = 2
    }
}
