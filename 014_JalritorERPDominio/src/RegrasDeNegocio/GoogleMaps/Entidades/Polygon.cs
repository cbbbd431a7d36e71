using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// An area filled on a static map, bounded by its points, in the fill colour given
    /// (0xRRGGBBAA).
    /// </summary>
    public class Polygon
    {
        public List<Coordenada> PolygonLatLng { get; set; } = new List<Coordenada>();
        public string Cor { get; set; }
    }
}
