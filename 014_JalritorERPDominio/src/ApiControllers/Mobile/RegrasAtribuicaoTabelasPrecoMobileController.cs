/*
 * Declares an api-prefixed controller class that defines no endpoints.
 */
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class RegrasAtribuicaoTabelasPrecoMobileController : ApiController
    {
    }
}
