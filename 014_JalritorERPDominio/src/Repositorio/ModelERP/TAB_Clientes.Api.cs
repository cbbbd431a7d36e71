// Members of TAB_Clientes that the APIs (PDV, mobile, portal) read, written from those users;
// the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Clientes
    {
        public bool? Ativo { get; set; }
        public string NomeFantasia { get; set; }
        public string RG { get; set; }
        public string InscricaoEstadual { get; set; }
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public string CEP { get; set; }
        public int? CodVendedores { get; set; }
    }
}
