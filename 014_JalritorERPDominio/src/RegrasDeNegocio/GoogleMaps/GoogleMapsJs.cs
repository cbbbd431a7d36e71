using System.Globalization;
using System.Text;
using System.Web;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;
using Jalritor.Util.UI;
using static Jalritor.Util.AppPortal.GoogleHelper;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps
{
    /// <summary>
    /// Draws an interactive map in the current page: loads the Maps JavaScript API with the
    /// installation's key and, once loaded, creates the map in its element with one marker per
    /// entry (icon and the HTML window opened on click).
    /// </summary>
    public class GoogleMapsJs
    {
        /// <summary>
        /// The script that draws the map; Gerar registers it in the page.
        /// </summary>
        public string MontaScript(Maps mapa)
        {
            var script = new StringBuilder();
            string funcao = "initMap_" + mapa.DivId;

            script.AppendLine("function " + funcao + "() {");
            script.AppendFormat(CultureInfo.InvariantCulture, "  var map = new google.maps.Map(document.getElementById('{0}'), {{ center: {{ lat: {1}, lng: {2} }}, zoom: {3} }});",
                HttpUtility.JavaScriptStringEncode(mapa.DivId), mapa.Lat, mapa.Lng, mapa.Zoom).AppendLine();
            script.AppendLine("  var info = new google.maps.InfoWindow();");

            foreach (var marker in mapa.Markers)
            {
                script.AppendFormat(CultureInfo.InvariantCulture, "  (function() {{ var m = new google.maps.Marker({{ position: {{ lat: {0}, lng: {1} }}, map: map, icon: '{2}' }});",
                    marker.Lat, marker.Lng, HttpUtility.JavaScriptStringEncode(marker.Icon ?? string.Empty));
                script.AppendFormat(" m.addListener('click', function() {{ info.setContent('{0}'); info.open(map, m); }}); }})();",
                    HttpUtility.JavaScriptStringEncode(marker.Info ?? string.Empty)).AppendLine();
            }

            script.AppendLine("}");
            script.AppendLine("(function() {");
            script.AppendLine("  if (window.google && window.google.maps) { " + funcao + "(); return; }");
            script.AppendLine("  var s = document.createElement('script');");
            script.AppendLine("  s.src = 'https://maps.googleapis.com/maps/api/js?key=" + HttpUtility.JavaScriptStringEncode(RetornaChaveMap()) + "&callback=" + funcao + "';");
            script.AppendLine("  s.async = true; document.head.appendChild(s);");
            script.AppendLine("})();");

            return script.ToString();
        }

        /// <summary>
        /// Registers the map's script to run when the page (or its partial postback) loads.
        /// </summary>
        public void Gerar(Maps mapa)
        {
            JavaScriptHelper.ExecutaScript(MontaScript(mapa), true);
        }
    }
}
