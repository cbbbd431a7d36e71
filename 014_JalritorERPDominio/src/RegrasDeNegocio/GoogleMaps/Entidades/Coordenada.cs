namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    /// <summary>
    /// A point of a static map's line or area.
    /// </summary>
    public class Coordenada
    {
        public Coordenada(decimal lat, decimal lng)
        {
            Lat = lat;
            Lng = lng;
        }

        public decimal Lat { get; set; }
        public decimal Lng { get; set; }
    }
}
