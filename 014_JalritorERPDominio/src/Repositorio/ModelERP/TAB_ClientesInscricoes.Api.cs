// Members of TAB_ClientesInscricoes that the mobile API's customer registrations read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesInscricoes
    {
        public string Descricao { get; set; }
        public string Inscricao { get; set; }
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public string CEP { get; set; }
        public int? CodFuncionarios { get; set; }
        public bool? Inativo { get; set; }
        /// <summary>
        /// The Funrural injunction's text; any text means the contribution is suspended.
        /// </summary>
        public string LiminarFunrural { get; set; }
        public string NumeroCAEPF { get; set; }
        public string Pomar { get; set; }
        public int? TipoFunrural { get; set; }
    }
}
