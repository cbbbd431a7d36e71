using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers;

namespace Jalritor.ERP.Web
{
    public static class WebApiConfig
    {
        public static void Register(HttpConfiguration config)
        {
            // The domain's own registration: the controllers' [RoutePrefix]/[Route] attributes,
            // the api/{controller}/{action}/{id} and api/{controller}/{id} routes and JSON only
            RoutesApiHelper.Regiter(config);
        }
    }
}
