namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades
{
    /// <summary>
    /// One row of a map indicator's query: where the marker goes, its icon and the HTML shown
    /// when it is clicked; the first row also gives the map's initial centre and zoom. The
    /// columns come as text and are converted by the indicator.
    /// </summary>
    public class MV_MarcadoresMapa
    {
        public string Latitude { get; set; }
        public string Longitude { get; set; }
        public string UrlImagemMarcador { get; set; }
        public string InfoHTML { get; set; }
        public string LatitudeInicial { get; set; }
        public string LongitudeInicial { get; set; }
        public string ZoomInicial { get; set; }
    }
}
