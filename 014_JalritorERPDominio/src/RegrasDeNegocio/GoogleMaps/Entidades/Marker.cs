namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// A map marker: position, icon address and the HTML shown when it is clicked.
    /// </summary>
    public class Marker
    {
        public decimal Lat { get; set; }
        public decimal Lng { get; set; }
        public string Icon { get; set; }
        public string Info { get; set; }
    }
}
