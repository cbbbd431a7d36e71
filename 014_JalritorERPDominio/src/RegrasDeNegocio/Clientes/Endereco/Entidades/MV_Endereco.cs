namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Endereco.Entidades
{
    /// <summary>
    /// An address of a customer (its own or one of its registrations) and, when known, its
    /// coordinates.
    /// </summary>
    public class MV_Endereco
    {
        public string Rua { get; set; }
        public string Numero { get; set; }
        public string Bairro { get; set; }
        public string Cidade { get; set; }
        public string Estado { get; set; }
        public int CodCidadeIBGE { get; set; }
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
    }
}
