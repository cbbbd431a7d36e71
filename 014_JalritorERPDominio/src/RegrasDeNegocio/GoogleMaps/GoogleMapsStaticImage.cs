/*
 * Builds a Google Static Maps request URL from a center, size, scale, zoom and map type fixed at
 * construction, adding markers, a filled polygon and a polyline path as query parameters.
 * MontarURLImagem builds the URL once through MontaURL. When that URL passes 15192 characters and
 * a polyline was given, RemoveCaracteresUrl drops evenly spaced polyline points and calls MontaURL
 * again. The map key is fetched anew on each build, and the instance holds nothing besides the
 * constructor values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Drawing.Imaging;
using System.Security.Cryptography;
using static Evvavex.Util.ConversorHelper;
using Evvavex.Util;
using Evvavex.Serialization.Json;
using System.Net.Http;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;
using static Jalritor.Util.AppPortal.GoogleHelper;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps
{
    // ConversorHelper, imported whole, has a method named String
    using String = System.String;
    public class GoogleMapsStaticImage
    {
        /// <summary>
        /// Set only by the constructor and read by MontaURL on every build.
        /// </summary>
        private Coordenada CentroImagem;
        private int Zoom;
        private TipoMapa TipoMapa;
        private int Altura;
        private int Largura;
        private int Escala;
        
        
        /// <summary>
        /// The defaults give a 640 by 640 satellite image at scale 1 and zoom 15; width comes first
        /// in the size parameter.
        /// </summary>
        public GoogleMapsStaticImage(Coordenada centroImagem, int altura = 640, int largura = 640, int escala = 1, TipoMapa tipoMapa = TipoMapa.Satelite, int zoom = 15)
        {
            CentroImagem = centroImagem;
            Altura = altura;
            Largura = largura;
            Zoom = zoom;
            TipoMapa = tipoMapa;
            Escala = escala;
        }
    
        public string MontarURLImagem(List<Marker> markers = null, Polyline polyline = null, Polygon polygon = null)
        {
            
            string url = MontaURL(markers, polyline, polygon);

            // Only polyline points are thinned, so without a polyline the URL stays as built.
            // Markers and polygon stay, and the result is not checked again, so it may still
            // exceed 15192 characters.
            if (!String.IsNullOrEmpty(url) && url.Length > 15192 && polyline != null)
                url = RemoveCaracteresUrl(url.Length - 15192, markers, polyline, polygon);

            return url.ToString();
        }
        
        private string RemoveCaracteresUrl(int quantidadeCaracteresRemover, List<Marker> markers = null, Polyline polyline = null, Polygon polygon = null)
        {
            Polyline polylineTemp = new Polyline();
            string urlCarros = string.Empty;
            List<int> indices = new List<int>();

            decimal qtdPoints = 0;
            int cont = 0;
            int indece = 0;
            // Each removed point is assumed to save 22 characters, and the count is rounded up:
            // 100 excess characters give 100 / 22 = 4.54, so 5 points go.
            qtdPoints = (decimal)quantidadeCaracteresRemover / 22;
            cont = Int(qtdPoints);
            if (qtdPoints > cont)
                cont++;

            for (int i = 1; i <= cont; i++)
            {
                if (i == 1)
                {
                    // Removed positions are multiples of Count / (cont + 1) with integer division:
                    // 50 points and cont 5 give a step of 8, so indices 8, 16, 24, 32 and 40 are
                    // dropped. With fewer points than cont + 1 the step is 0, and only index 0 is
                    // dropped.
                    indece = (int)(polyline.PolylineLatLng.Count() / (cont + 1));
                    indices.Add(indece);
                }
                else
                    indices.Add(indece * i);
            }

            for (int i = 0; i < polyline.PolylineLatLng.Count(); i++)
            {
                if (indices.Contains(i))
                    continue;

                // Points are copied into a new Polyline, so the caller's polyline keeps all its
                // points.
                polylineTemp.PolylineLatLng.Add(new Coordenada(polyline.PolylineLatLng[i].Lat,
                                                               polyline.PolylineLatLng[i].Lng));
            }

            return MontaURL(markers, polylineTemp, polygon);
        }

        private string MontaURL(List<Marker> markers = null, Polyline polyline = null, Polygon polygon = null)
        {
            string chaveGoogleMaps = RetornaChaveMap();
            // Parameters are appended in a fixed order, with the polyline path last, after markers
            // and polygon.
            var url = new StringBuilder("https://maps.googleapis.com/maps/api/staticmap?key=" + chaveGoogleMaps);

            //Montar comando da imagem
            url.Append(String.Format("&center={0},{1}", CentroImagem.Lat, CentroImagem.Lng));
            url.Append(String.Format("&size={0}x{1}", Largura, Altura));
            url.Append(String.Format("&scale={0}", Escala));
            url.Append(String.Format("&zoom={0}", Zoom));
            url.Append(NomeTipoMapa());
            url.Append(CriarMarkers(markers));
            url.Append(CriarPolygon(polygon));
            url.Append(CriarPolyline(polyline));
            return url.ToString();
        }

        private string NomeTipoMapa()
        {
            switch (TipoMapa)
            {
                case TipoMapa.Rua:
                    return "&maptype=roadmap";

                case TipoMapa.Satelite:
                    return "&maptype=satellite";

                case TipoMapa.Hibrido:
                    return "&maptype=hybrid";

                // Any other TipoMapa value adds no maptype, so the service uses its default road
                // map.
                default:
                    return "";
                
            }
        }
   
        private string CriarPolygon(Polygon polygon)
        {
            StringBuilder urlPolygon = new StringBuilder();
            // A polygon needs at least three points, and its outline color is fully transparent,
            // so only the fill from Cor shows.
            if (polygon != null && polygon.PolygonLatLng.Count > 2)

            {
                urlPolygon.Append("&path=color:0x00000000|fillcolor:" + polygon.Cor + "|weight:2");
                foreach (var path in polygon.PolygonLatLng)
                {
                    urlPolygon.Append(String.Format("|{0},{1}", path.Lat, path.Lng));
                }

            }
            return urlPolygon.ToString();
        }

        private string CriarPolyline(Polyline polyline)
        {
            StringBuilder urlPolyline = new StringBuilder();
            // A polyline needs at least two points; each point is appended as |lat,lng after the
            // color from Cor and weight 2.
            if (polyline != null && polyline.PolylineLatLng.Count > 1)
            {
                urlPolyline.Append("&path=color:" + polyline.Cor + "|weight:2");

                foreach (var path in polyline.PolylineLatLng)
                {
                    urlPolyline.Append(String.Format("|{0},{1}", path.Lat, path.Lng));
                }

            }
            return urlPolyline.ToString();
        }
   
        private string CriarMarkers(List<Marker> markers)
        {
            StringBuilder urlMarker = new StringBuilder();
            if (markers != null) {
                foreach (var marker in markers)
                {
                    // Each marker becomes its own markers parameter, always red, with %7C as the
                    // URL-encoded pipe between style, label and position.
                    urlMarker.Append(String.Format("&markers=color:red%7Clabel:{0}%7C{1},{2}", marker.Label, marker.Lat, marker.Lng));
                }
            }
            return urlMarker.ToString();
        }
    }
}
