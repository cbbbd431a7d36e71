namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// A map marker: position, icon address, the HTML shown when it is clicked and the label the
    /// static image prints on it.
    /// </summary>
    public class Marker
    {
        public decimal Lat { get; set; }
        public decimal Lng { get; set; }
        public string Icon { get; set; }
        public string Info { get; set; }
        public string Label { get; set; }
    }
}
