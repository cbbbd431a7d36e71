/*
 * Describes the customer nested in an Entrega. Every field is a string, including dates, postcode,
 * phone numbers and address number, so no format or range is checked when values are set.
 */
namespace Jalritor.Integracoes.Fusion.Model
{
    class Cliente
    {
        public string descr_cliente { get; set; }
        public string razao_cliente { get; set; }
        /// <summary>
        /// The CNPJ is kept as text, so any punctuation or leading zeros stay exactly as supplied.
        /// </summary>
        public string cnpj_cliente { get; set; }
        public string end_cliente { get; set; }
        public string bairro_cliente { get; set; }
        public string num_end_cliente { get; set; }
        public string uf_cliente { get; set; }
        public string cidade_cliente { get; set; }
        public string cep_cliente { get; set; }
        public string email1_cliente { get; set; }
        public string email2_cliente { get; set; }
        public string email3_cliente { get; set; }
        public string tel1_cliente { get; set; }
        public string tel2_cliente { get; set; }
        public string tel3_cliente { get; set; }
        public string data_cadastro_cliente { get; set; }
        public string codigo_cliente { get; set; }
        public string filial_padrao { get; set; }
        public string cliente_cod_rota_erp { get; set; }
        public string cliente_descricao_rota { get; set; }
       
        /// <summary>
        /// EntregaEnd has its own ref_entrega, and Entrega holds one of those as entrega_end_alt,
        /// so one delivery can carry two different references.
        /// </summary>
        public string ref_entrega { get; set; }
 
    }
}
