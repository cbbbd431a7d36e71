using Newtonsoft.Json;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record J2 is one item line of a J1 document. ValorTotalLiquido must equal Quantidade times
    /// ValorUnitario minus ValorDesconto plus ValorAcrescimo, rounded to two places. For example, 3
    /// units at 1.50 with a discount of 0.20 and no surcharge gives 4.30. Both decimal-places
    /// properties always return 2, so quantity and unit price must already fit two decimals. CST,
    /// CSOSN and Aliquota are not serialized; they are only available to whatever builds the
    /// record, for use when the default tax does not apply. DataEmissao is nullable, so it can be
    /// serialized as null.
    /// </summary>
    public class RegistroJ2
    {
        /// <summary>
        /// Informe o N.º Inscrição no CNPJ / MF XXXXXXXXXXXXXX
        /// </summary>
        public string CNPJ { get; set; }
        /// <summary>
        /// Data de Emissão do Documento
        /// </summary>
        public DateTime? DataEmissao { get; set; }
        /// <summary>
        /// Número sequencial do item dentro do documento fiscal, o número deve ser sempre de 4 dígitos
        /// </summary>
        public int NumeroItem { get; set; }
        /// <summary>
        /// Código do Item de Produto (W_Produtos)
        /// </summary>
        public int? CodProdutos { get; set; }
        /// <summary>
        /// Descrição do Produto ou Serviço
        /// </summary>
        public string Descricao { get; set; }
        /// <summary>
        /// Quantidade
        /// </summary>
        public decimal Quantidade { get; set; }
        /// <summary>
        /// Unidade de Medida de Comercialização
        /// </summary>
        public string Unidade { get; set; }
        /// <summary>
        /// Valor Unitário do Item de Produto (W_ProdutosPrecos)
        /// </summary>
        public decimal ValorUnitario { get; set; }
        /// <summary>
        /// Valor de Desconto
        /// </summary>
        public decimal ValorDesconto { get; set; }
        /// <summary>
        /// Valor de Acréscimo
        /// </summary>
        public decimal ValorAcrescimo { get; set; }
        /// <summary> 
        /// Valor total líquido Resultado da operação (Quantidade * Preço Unitário - Desconto + Acréscimo) 
        /// O valor total líquido do registro J2 deve estar na fórmula da equação especificada acima gravado com 2 casas decimais, 
        /// ou o ECF deverá retornar um erro de formatação HardwareBridge 7 (0X7) 
        /// Caso o valor líquido fizer desconto maior que a compra, deve-se emitir erro para o registro. 
        /// </summary>
        public decimal ValorTotalLiquido { get; set; }
        /// <summary>
        /// Código do Totalizador Parcial
        /// </summary>
        public string CodigoTotalizador { get; set; }
        /// <summary>
        /// Casas decimais da Quantidade
        /// </summary>
        public int CasasDecimaisQuantidade { get { return 2; } }
        /// <summary>
        /// Casas decimais do Valor Unitário
        /// </summary>
        public int CasasDecimaisValoUnitario { get { return 2; } }
        /// <summary>
        /// Numeração da Nota Fiscal Manual modelo 1 (B) Na série "B" quando o campo Tipo de Emissão seja "NF-e XML" , 
        /// o número da Nota Fiscal espelha o campo [J1.1] quando  Tipo de Emissão seja "NFCe" o número da Nota Fiscal espelha o campo [J4.2]
        /// </summary>
        public int NumeroNF { get; set; }
        /// <summary>
        /// Série da Nota Fiscal Manual modelo 1 (B) xxx "B" quando o campo Tipo de Emissão seja "NF-e XML" , 
        /// o número da Nota Fiscal espelha o campo [J1.1] quando  Tipo de Emissão seja "NFCe" a série da Nota Fiscal espelha o campo [J4.3]
        /// </summary>
        public string SerieNF { get; set; }
        /// <summary>
        /// Chave de acesso da NFC-e na venda de NFC-e, ou da NFe-e na sucesso na venda de NFE-e ela pode ser 0 na Venda Normal
        /// </summary>
        public string ChaveAcessoNF { get; set; }
        /// <summary>
        /// Evidência do Registro Pai
        /// Somente se deve preencher quantos houver registros J3 gerados para este J2 processado.
        /// Conteúdo = número de registros J3 gerados
        /// </summary>
        public int QuantidadeRegistrosEvidencia { get; set; }
        /// <summary>
        /// Nota Fiscal/Venda
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_Notas { get; set; }
        /// <summary>
        /// Item da nota (referência)
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_NotasItens { get; set; }
        /// <summary>
        /// Produto, usado quando vem do J2 normal, pois no caso com atrelameto a informação está no J2 pai
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_Produtos { get; set; }
        /// <summary>
        /// CST caso o tributo padrão não seja respeitado
        /// </summary>
        [JsonIgnore]
        public string CST { get; set; }
        /// <summary>
        /// CSOSN caso empresa seja Simples Nacional
        /// </summary>
        [JsonIgnore]
        public string CSOSN { get; set; }
        /// <summary>
        /// Alíquota do Produto, para ser usada caso o tributo padrão não seja respeitado
        /// </summary>
        [JsonIgnore]
        public string Aliquota { get; set; }
    }
}
