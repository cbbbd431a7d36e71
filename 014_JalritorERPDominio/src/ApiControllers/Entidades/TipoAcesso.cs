/*
 * Internal to its assembly; the default value 0 is Portal.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.ApiControllers.Entidades
{
    enum TipoAcesso
    {
        Portal = 0,
        Mobile = 1
    }
}
