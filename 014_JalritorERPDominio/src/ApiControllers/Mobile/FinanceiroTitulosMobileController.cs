using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public partial class FinanceiroTitulosMobileController : ApiController
    {
        /// <summary>
        /// Obtém os títulos financeiros do cliente.
        /// </summary>
        [Route("FinanceiroTitulosMobile")]
        public IHttpActionResult Get_V1()
        {
            // Como o DataCorte é nulo, o parâmetro será passado como default value.
            return Get_V1(default(DateTime).ToString());
        }
    }
}
