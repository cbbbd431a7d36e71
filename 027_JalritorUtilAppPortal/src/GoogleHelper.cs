using Jalritor.Util.API;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;

namespace Jalritor.Util.AppPortal
{
    /// <summary>
    /// The Google Maps key of the installation and the geocoding of a city. The key is the
    /// ChaveGoogleMaps setting; the maps address is the UrlGoogleMaps setting, by default Google's.
    /// </summary>
    public static class GoogleHelper
    {
        public static string RetornaChaveMap()
        {
            return ConfigurationManager.AppSettings["ChaveGoogleMaps"] ?? string.Empty;
        }

        /// <summary>
        /// Fills the latitude and longitude of the city ("Cidade - UF, Brasil") from the geocoding
        /// service; throws when the service finds no place for it.
        /// </summary>
        public static void Geolocalizacao(object codigoIBGE, string cidade, string estado, ref decimal? lat, ref decimal? lng)
        {
            string url = ConfigurationManager.AppSettings["UrlGoogleMaps"];
            if (string.IsNullOrEmpty(url)) url = "https://maps.googleapis.com/";

            var parametros = new Dictionary<string, object>
            {
                { "address", string.Format("{0} - {1}, Brasil", cidade, estado) },
                { "key", RetornaChaveMap() }
            };
            var retorno = JObject.Parse(new Comunicacao(url, "maps/api/geocode/json").GetAsync(parametros));

            var local = retorno.SelectToken("results[0].geometry.location");
            if ((string)retorno["status"] != "OK" || local == null)
                throw new Exception(string.Format("Não foi possível localizar a cidade {0} - {1} ({2}).", cidade, estado, retorno["status"]));

            lat = decimal.Parse((string)local["lat"], CultureInfo.InvariantCulture);
            lng = decimal.Parse((string)local["lng"], CultureInfo.InvariantCulture);
        }
    }
}
