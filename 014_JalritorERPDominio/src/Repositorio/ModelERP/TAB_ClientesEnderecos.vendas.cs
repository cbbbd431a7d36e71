namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // The address itself: whose it is and where (the notes' delivery and pickup addresses).
    public partial class TAB_ClientesEnderecos
    {
        public int? CodClientes { get; set; }
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public int? CodCidades { get; set; }
        public string CEP { get; set; }
    }
}
