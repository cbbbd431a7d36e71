/*
 * Posts the route request, serialized as JSON, to the Google Routes computeRoutes endpoint with
 * the map key in the query string, and deserializes the JSON answer into RetornoTrajetoOtimizado.
 */
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.Security.Cryptography;
using static Evvavex.Util.ConversorHelper;
using Evvavex.Util;
using Evvavex.Serialization.Json;
using System.Net.Http;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;
using static Jalritor.Util.AppPortal.GoogleHelper;
using Jalritor.Util.API;
using System.Web;
using Jalritor.Util.API.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps
{
    public class GerarTrajetoGoogle
    {
        public RetornoTrajetoOtimizado Gerar(DadosTrajeto dados)
        {
            Dictionary<string, object> headers = new Dictionary<string, object>();
            headers.Add("X-Goog-Api-Key", RetornaChaveMap());

            // The Routes API returns only the fields named in this mask, so any field
            // RetornoTrajetoOtimizado needs beyond optimized waypoint order, duration, distance
            // and polyline must be added here.
            ParameterHeader p = new ParameterHeader { Name = "X-Goog-FieldMask", Value = "routes.optimizedIntermediateWaypointIndex,routes.duration,routes.distanceMeters,routes.polyline" };
            string Response = new Comunicacao("https://routes.googleapis.com/", "directions/v2:computeRoutes?key=" + RetornaChaveMap(), "").asParameterHeader(p).PostJsonAsync(JsonHelper.SerializeObject(dados), null);

            return JsonHelper.DeserializeObject<RetornoTrajetoOtimizado>(Response);
        }

    }
}
