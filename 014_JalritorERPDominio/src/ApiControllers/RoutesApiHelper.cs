/*
 * Configures Web API at startup: maps attribute routes and two convention routes, leaves JSON as
 * the response formatter, and uses reflection to replace the framework's shared controller route
 * handler with one whose HTTP handlers require session state. The nested route handler builds a
 * SessionControllerHandler from each request's route data.
 */
using System;
using System.Collections.Generic;
using System.Net.Http.Formatting;
using System.Reflection;
using System.Web;
using System.Web.Http;
using System.Web.Http.WebHost;
using System.Web.Routing;

namespace Jalritor.ERP.Dominio.ApiControllers
{
    public static class RoutesApiHelper
    {
        public static void Regiter(HttpConfiguration config)
        {
            config.MapHttpAttributeRoutes();

            // Reads a private static field by name; if the field is not found, the swap is skipped
            // and handlers are created without session.
            FieldInfo instance = typeof(HttpControllerRouteHandler).GetField("_instance", BindingFlags.NonPublic | BindingFlags.Static);

            if (instance != null)
            {
                // Thread-safe Lazy, so concurrent first requests still create a single handler
                // instance.
                instance.SetValue(null, new Lazy<HttpControllerRouteHandler>(() => new SessionHttpControllerRouteHandler(), true));
            }

            // Routes are matched in registration order, so api/Pedidos/Listar/5 binds Listar as
            // the action here before DefaultApi is tried.
            config.Routes.MapHttpRoute(
                name: "WithActionApi",
                routeTemplate: "api/{controller}/{action}/{id}",
                defaults: new { id = RouteParameter.Optional }
            );

            config.Routes.MapHttpRoute(
                name: "DefaultApi",
                routeTemplate: "api/{controller}/{id}",
                defaults: new { id = RouteParameter.Optional }
            );

            // XML is removed from both the global and the passed configuration, so clients asking
            // for XML still receive JSON.
            var appXmlType = GlobalConfiguration.Configuration.Formatters.XmlFormatter;
            GlobalConfiguration.Configuration.Formatters.Remove(appXmlType);
            config.Formatters.Remove(config.Formatters.XmlFormatter);
            config.Formatters.JsonFormatter.SerializerSettings.ReferenceLoopHandling = Newtonsoft.Json.ReferenceLoopHandling.Ignore;
            // Null properties are omitted, so a Clientes with Email null serializes without an
            // Email key.
            config.Formatters.JsonFormatter.SerializerSettings.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore;
        }

        // override route handler
        public class SessionHttpControllerRouteHandler : HttpControllerRouteHandler
        {
            protected override IHttpHandler GetHttpHandler(
                RequestContext requestContext)
            {
                return new SessionControllerHandler(requestContext.RouteData);
            }
        }

        // the thing that actually gives you session
        public class SessionControllerHandler : HttpControllerHandler,
            System.Web.SessionState.IRequiresSessionState
        {
            /// <summary>
            /// IRequiresSessionState makes ASP.NET load session before this handler runs.
            /// </summary>
            public SessionControllerHandler(RouteData routeData)
                : base(routeData)
            {
            }
        }
    }
}
