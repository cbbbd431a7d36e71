using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades
{
    /// <summary>
    /// A map indicator: the element it is drawn in, where it starts and its markers.
    /// </summary>
    public class GraficoMapa
    {
        public GraficoMapa()
        {
            Marcadores = new List<Marker>();
        }

        public string IdComponenteMapa { get; set; }
        public decimal LatitudeInicial { get; set; }
        public decimal LongitudeInicial { get; set; }
        public int ZoomInicial { get; set; }
        public List<Marker> Marcadores { get; set; }
    }
}
