namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Endereco.Entidades
{
    /// <summary>
    /// A point on the map.
    /// </summary>
    public class MV_Coordenadas
    {
        public decimal Latitude { get; set; }
        public decimal Longitude { get; set; }
    }
}
