using Newtonsoft.Json;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record P2 carries a product's tax data. Aliquota is derived and not stored, and the source
    /// fields AliquotaICMS, CST, CSOSN and the keys are not serialized. Cod is kept apart from
    /// CodProduto, and only CodProduto is sent.
    /// </summary>
    public class RegistroP2
    {
        /// <summary>
        /// Informe o N.º Inscrição no CNPJ / MF XXXXXXXXXXXXXX
        /// </summary>
        public string CNPJ { get; set; }
        /// <summary>
        /// Código do Item de Produto (W_Produtos)
        /// </summary>
        public int CodProduto { get; set; }

        /// <summary>
        /// Código de Especificação do Produto (CEST)
        /// </summary>
        public string CEST { get; set; }

        /// <summary>
        /// Código de Comunicação (NCM)
        /// </summary>
        public string NCM { get; set; }

        /// <summary>
        /// Descrição do Produto ou Serviço
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Unidade de Medida de Comercialização XX
        /// </summary>
        public string Unidade { get; set; }
        
        /// <summary>
        /// Alíquota do ICMS do registro se referer a Carga Tributária entregue na Substituição Tributária. 
        /// Se o campo Tipo da Tributação for "T" carregar o valor da alíquota no parâmetro. 
        /// Caso contrário, carregar 0 (zero) no parâmetro.
        /// </summary>
        public decimal Aliquota 
        { 
            // Only an exact, case-sensitive "T" sends the rate. For example, Tributacao "T" with
            // an AliquotaICMS of 18 sends 18, while "F", "t" or null sends 0. An AliquotaICMS set
            // for a non-"T" product is therefore never sent.
            get { return Tributacao == "T" ? AliquotaICMS : 0M; }
        }

        /// <summary>
        /// IAT - Indicador de Arredondamento do Item de Produto
        /// </summary>
        public string IAT { get; set; }

        /// <summary>
        /// IPPT – Indicador de Producao do Item de Produto
        /// M – Produzido em Escala pelo Fabricante
        /// P – Produzido por outras empresas
        /// T – Não há produção desta empresa
        /// </summary>
        public string IPPT { get; set; }

        /// <summary>
        /// Código do Setor
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_ProdutosGrupos { get; set; }

        /// <summary>
        /// Tipo da Tributação do Produto, depende de onde vem o produto:
        /// *Fabricado 
        /// * E1 (F1) – Se Emissão do Registro e for “1” 
        /// * E2 (P2) – Se Emissão do Registro e for “2” 
        /// * E3 (P2) – Se Emissão do Registro for “3” e Origem no Registro = “0” (Própria) 
        /// * * F1 -> W_Produtos.AUX_Tributacao 
        /// * * P2 -> Determinado pela fórmula padrão para produtos fabricados indicada no final da tabela via W_Produtos.AUX_TributacaoST
        /// 
        /// * Comprado (P2) 
        /// * E3 (P1) – Se Emissão do Registro for “3” e Origem no Registro = “1” (Comprada para Revenda) 
        /// * * P2 (PAF Padrao 4.9.3-Pag.128) -> Determinado pela fórmula padrão para produtos revendidos indicada no final da tabela via W_ProdutosICMS.CST.
        /// 
        /// * A Validação do ST sera feita na Fórmula Padrao via W_ProdutosICMS.CST_Saida
        /// </summary>
        public string Tributacao { get; set; }

        /// <summary>
        /// Valor Unitário do Item de Produto
        /// </summary>
        public decimal ValorUnitario { get; set; }

        /// <summary>
        /// Evidência do Registro Pai. Somente se deve preencher quantos houver registros E4 gerados para este E2 processado. 
        /// Conteúdo = número de registros E4 gerados.
        /// </summary>
        public int QuantidadeRegistrosEvidencia { get; set; }

        /// <summary>
        /// Carga tributária do Produto, gravada na W_ProdutosICMS ou "0" se o produto nao tem unidade tributária associada
        /// </summary>
        [JsonIgnore]
        public decimal AliquotaICMS { get; set; }
        /// <summary>
        /// CSOSN de saída do ICMS do Produto
        /// </summary>
        [JsonIgnore]
        public string CSOSN { get; set; }
        /// <summary>
        /// CST de saída do ICMS do Produto
        /// </summary>
        [JsonIgnore]
        public string CST { get; set; }
        /// <summary>
        /// Código do produto cast para int, pois o código no calterio deve ser um int
        /// </summary>
        [JsonIgnore]
        public int Cod { get; set; }
        /// <summary>
        /// Variavel interna para gerar o E4, produto do E2
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_Produtos { get; set; }
        /// <summary>
        /// Variavel interna para gerar o E4 e envio no registro E2
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_ProdutosICMS { get; set; }
        /// <summary>
        /// Variavel interna para gerar o E4, produto preco do E2
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_ProdutosPrecos { get; set; }
    }
}
