using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// An interactive map drawn in the page: the element it fills, its center and its markers.
    /// </summary>
    public class Maps
    {
        public Maps()
        {
            Markers = new List<Marker>();
            Zoom = 7;
        }

        /// <summary>Id of the page element (div) the map is drawn in.</summary>
        public string DivId { get; set; }
        public decimal Lat { get; set; }
        public decimal Lng { get; set; }
        public int Zoom { get; set; }
        public List<Marker> Markers { get; set; }
    }
}
