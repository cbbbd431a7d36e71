using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// A line drawn on a static map through its points, in the colour given (0xRRGGBB).
    /// </summary>
    public class Polyline
    {
        public List<Coordenada> PolylineLatLng { get; set; } = new List<Coordenada>();
        public string Cor { get; set; }
    }
}
