/*
 * Internal enum; Produto is 0 and therefore the default value.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.Integracoes.Sigi
{
    enum TipoLog
    {
        Produto = 0,
        Cliente = 1
    }
}
