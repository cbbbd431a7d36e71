using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record E2 carries one product's stock line for the fiscal stock report. Fields marked
    /// JsonIgnore hold source keys for internal use and are left out of the serialized record, so
    /// the sent payload carries only the layout fields.
    /// </summary>
    class RegistroE2
    {
        /// <summary>
        /// CNPJ da Empresa
        /// </summary>
        public string CNPJ { get; set; }
        /// <summary>
        /// Código do Item de Produto
        /// </summary>
        public int CodProduto { get; set; }
        /// <summary>
        /// Código de Especificação do Produto (CEST)
        /// </summary>
        public string CEST { get; set; }
        /// <summary>
        /// Informe o Código de Comunicação (NCM) do Item de Produto, sem pontuação (máscara).
        /// </summary>
        public string NCM { get; set; }
        /// <summary>
        /// Descrição do Item de Produto
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Unidade de Medida de Comercialização XX
        /// </summary>
        public string Unidade { get; set; }
        /// <summary>
        /// Campo sempre será preenchido com o valor = 1
        /// </summary>
        public string Mensuracao { get; set; }
        /// <summary>
        /// Quantidade do Item de Produto à Venda no Estoque
        /// </summary>
        public decimal Estoque { get; set; }
        /// <summary>
        /// X que representa os E3s que o E2 tem
        /// </summary>
        public int QuantidadeRegistrosEvidencia { get; set; }
        /// <summary>
        /// Chave do W_Produtos da origem
        /// </summary>
        [JsonIgnore]
        public int ChaveTAB_Produtos { get; set; }
        /// <summary>
        /// Chave do E_ProdutosEstoque da origem
        /// </summary>
        [JsonIgnore]
        public int ChaveTAB_ProdutosEstoque { get; set; }
    }
}
