/*
 * Serves the parameterless v2 route by delegating to the string-taking overload.
 */
using System;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile;

public partial class ClientesMobileController : ApiController
{
    [Route("v2/ClientesMobile")]
    public IHttpActionResult Get_V2()
    {
        // DateTime.MinValue is formatted using the current culture.
        return Get_V2(DateTime.MinValue.ToString());
    }
}
