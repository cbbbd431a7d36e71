namespace Jalritor.ERP.Dominio.ApiControllers.Entidades
{
    /// <summary>
    /// A phone number of a customer as the API sends and reads it, with its kind.
    /// </summary>
    public class Telefones
    {
        public int Cod { get; set; }
        public int CodCliente { get; set; }
        public int CodTelefonesTipos { get; set; }
        public string Telefone { get; set; }
        public string DescricaoTelefone { get; set; }
    }
}
