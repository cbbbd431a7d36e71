namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// A map marker: its position, the label a static map prints on it, and the icon and HTML
    /// info box of the interactive maps.
    /// </summary>
    public class Marker
    {
        public decimal Lat { get; set; }
        public decimal Lng { get; set; }
        public string Label { get; set; }
        public string Icon { get; set; }
        public string Info { get; set; }
    }
}
