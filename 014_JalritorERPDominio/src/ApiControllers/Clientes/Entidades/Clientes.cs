using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Clientes.Entidades
{
    /// <summary>
    /// A customer as the v2 API (api/v2/Clientes) sends and reads it: name and the main and
    /// billing addresses nested. A field left out reads as null, which the update takes as "keep
    /// the stored value".
    /// </summary>
    public class Clientes
    {
        public int? Cod { get; set; }
        public string Nome { get; set; }
        public string NomeFantasia { get; set; }
        public Enderecos EnderecoPrincipal { get; set; }
        public Enderecos EnderecoPagamento { get; set; }
        public bool? Bloqueado { get; set; }
        public bool? Ativo { get; set; }
        public List<Telefones> Telefones { get; set; }
        public List<Emails> Emails { get; set; }
    }

    public class Enderecos
    {
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public int? CodCidades { get; set; }
        public string CEP { get; set; }
        public string PontoReferencia { get; set; }
    }

    public class Telefones
    {
        public int CodTelefonesTipos { get; set; }
        public string Telefone { get; set; }
        public string DescricaoTelefone { get; set; }
    }

    public class Emails
    {
        public string Email { get; set; }
        public TipoEmail Tipo { get; set; }
        public string Descricao { get; set; }
    }
}
