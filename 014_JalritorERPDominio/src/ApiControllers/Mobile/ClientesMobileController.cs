/*
 * Serves GET api/ClientesMobile by passing the earliest possible date, as text, to the string
 * overload of Get_V1.
 */
using Jalritor.Util.API;
using System;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public partial class ClientesMobileController : ApiController
    {
        #region ClientesMobile

        [Route("ClientesMobile")]
        public IHttpActionResult Get_V1()
        {
            // ToString uses the current culture, so the date text depends on server settings.
            return Get_V1(DateTime.MinValue.ToString());
        }

        #endregion
    }
}
