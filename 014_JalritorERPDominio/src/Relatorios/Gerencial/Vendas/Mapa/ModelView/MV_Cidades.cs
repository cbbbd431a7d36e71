/*
 * One distinct city from the map query, with its coordinates kept as strings as they are stored.
 * Null or empty coordinates trigger geolocation in Mapa.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Mapa.ModelView
{
    public class MV_Cidades
    {
        public int CodCidades { get; set; }
        public int CodCidadeIBGE { get; set; }
        public string Cidade { get; set; }
        public string Estado { get; set; }
        public string Lat { get; set; }
        public string Lng { get; set; }
    }
}
