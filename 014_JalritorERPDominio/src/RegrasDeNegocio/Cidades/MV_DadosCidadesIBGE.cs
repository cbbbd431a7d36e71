namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cidades
{
    /// <summary>
    /// A city still without latitude or longitude, with the IBGE codes of the city, its state and
    /// country that locate it.
    /// </summary>
    public class MV_DadosCidadesIBGE
    {
        public int CodCidades { get; set; }
        public int CodCidadeIBGE { get; set; }
        public int CodEstadoIBGE { get; set; }
        public int CodPaisIBGE { get; set; }
        public string NomePaisIBGE { get; set; }
        public string Lat { get; set; }
        public string Lng { get; set; }
    }
}
