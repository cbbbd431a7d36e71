/*
 * Response of a PulsarPay client registration: a message, a numeric code and a data list that the
 * constructor starts empty, so it is not null on a fresh instance. PessoaId mirrors a legal-entity
 * record with CNPJ, company and trade names, registration status, size and capital, and points to
 * related records through pessoa_id and endereco_id. CidadeId describes a city with its IBGE code
 * and uf_id. Dates and money are strings, and fields typed object take any JSON value, including
 * null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class ClientesCadastroResponse
    {
        internal ClientesCadastroResponse()
        {
            data = new List<Datum>();
        }
        public string mensagem { get; set; }
        public int codigo { get; set; }
        public List<Datum> data { get; set; }
    }

    internal class PessoaId
    {
        public int id { get; set; }
        public bool migrado { get; set; }
        public string data_ultima_atualizacao { get; set; }
        public int tipo_pessoa_id { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
        public string cnpj { get; set; }
        public string tipo_sede { get; set; }
        public string data_abertura { get; set; }
        public string razao_social { get; set; }
        public string nome_fantasia { get; set; }
        public string telefone { get; set; }
        public object celular { get; set; }
        public string email { get; set; }
        public object skype { get; set; }
        public string cep { get; set; }
        public string porte { get; set; }
        public string natureza_juridica { get; set; }
        public string entidade_federativa_responsavel { get; set; }
        public string situacao_cadastral { get; set; }
        public string motivo_situacao_cadastral { get; set; }
        public string data_situacao_cadastral { get; set; }
        public string situacao_especial { get; set; }
        public object data_situacao_especial { get; set; }
        public string capital_social { get; set; }
        public object inscricao_estadual { get; set; }
        public object inscricao_municipal { get; set; }
        public object ramo_atividade { get; set; }
        public int pessoa_id { get; set; }
        public int endereco_id { get; set; }
    }

    internal class CidadeId
    {
        public int id { get; set; }
        public string nome { get; set; }
        /// <summary>
        /// The IBGE code is a string here, while Entidades.Cliente.CodigoIBGE is an int, so values
        /// need converting between the two.
        /// </summary>
        public string ibge_code { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
        public int uf_id { get; set; }
    }
}
