// Members of TAB_Empresas that the financial rules (titles, bank remittances and returns, card
// reconciliation, bank webhooks) read and write; the map leaves them to EF's conventions (a column of
// the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Empresas
    {
        public string Bairro { get; set; }
        public string CEP { get; set; }
        public string CNPJ { get; set; }
        public string Email { get; set; }
        public string Endereco { get; set; }
        public string EnderecoNr { get; set; }
        public string RazaoSocial { get; set; }
        public string SenhaCertificadoDigital { get; set; }
        public string Telefone { get; set; }
        public int? CodCidades { get; set; }
        [System.ComponentModel.DataAnnotations.Schema.ForeignKey("CodCidades")]
        public virtual TAB_Cidades TAB_Cidades { get; set; }
    }
}
