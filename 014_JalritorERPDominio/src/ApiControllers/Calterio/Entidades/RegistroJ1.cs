using Newtonsoft.Json;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// The numeric values are the ones written into the record, so renumbering a member changes the
    /// data sent.
    /// </summary>
    public enum TipoDocumentoRegistroA2
    {
        NFCe = 1,
        ComprovanteNaoFiscal = 2,
        NotaFiscal = 3
    }

    /// <summary>
    /// Valor is pinned to 1 and Percentual takes 2 by implicit increment; inserting a member before
    /// Percentual would shift its value.
    /// </summary>
    public enum IndicadorDescontoAcrescimo
    {
        Valor = 1,
        Percentual
    }

    /// <summary>
    /// Record J1 is a sale document header. ValorTotalLiquido is expected to equal ValorSubtotal
    /// minus ValorDesconto plus ValorAcrescimo. For example, a subtotal of 100.00 with a discount
    /// of 5.00 and a surcharge of 2.00 gives 97.00. The two indicator properties always return "V",
    /// so discounts and surcharges here are always sent as amounts, never as percentages.
    /// QuantidadeRegistrosEvidencia must match the number of J2 items actually produced for this
    /// header. DataEmissao is serialized as a raw DateTime, unlike the records that format dates
    /// through FormatHelper.
    /// </summary>
    public class RegistroJ1
    {
        /// <summary>
        /// Informe o N.º Inscrição no CNPJ / MF XXXXXXXXXXXXXX
        /// </summary>
        public string CNPJ { get; set; }
        /// <summary>
        /// Data de Emissão da Nota
        /// </summary>
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// Subtotal do Valor Total Líquido Acumulado (Somatório dos valores líquidos dos registros J2 + Somatório do campo Valor de Acréscimo dos registros J2 – Somatório do campo Valor de Desconto dos registros J2)
        /// </summary>
        public decimal ValorSubtotal { get; set; }
        /// <summary>
        /// Valor total de desconto sobre o Subtotal do documento (substitui os campos de "Valor de Desconto dos registros J2")
        /// </summary>
        public decimal ValorDesconto { get; set; }
        /// <summary>
        /// Indicador do tipo do desconto no campo Valor de Desconto: 
        /// * V - Valor 
        /// * P - Percentual 
        /// 
        /// Válido somente quando o campo Valor de Desconto é maior que zero. Caso contrário, informar o valor fixo "V"
        /// </summary>
        public string IndicadorDesconto { get { return "V"; } }
        /// <summary>
        /// Valor total de acréscimo sobre o Subtotal do documento (substitui os campos de "Valor de Acréscimo dos registros J2")
        /// </summary>
        public decimal ValorAcrescimo { get; set; }
        /// <summary>
        /// Indicador do tipo do desconto no campo Valor de Acréscimo: 
        /// * V - Valor 
        /// * P - Percentual 
        /// 
        /// Válido somente quando o campo Valor de Acréscimo é maior que zero. Caso contrário, informar o valor fixo "V"
        /// </summary>
        public string IndicadorAcrescimo { get { return "V"; } }
        /// <summary>
        /// Valor Total Líquido do Documento (SubTotal – Desconto + Acréscimo)
        /// </summary>
        public decimal ValorTotalLiquido { get; set; }
        /// <summary>
        /// Tipo do Documento Fiscal de Venda
        /// * 1 - NFC-e
        /// * 2 - Cupom-Cópia
        /// * 3 - NF-e XML
        /// * 4 - Importado XML
        ///
        ///   1, 2, e 3 são emitidos pelo ECF automaticamente pelo decorrer do processo de emissão de venda.
        ///   4 deve ser informado no processo de integração caso a venda tenha sido por um XML de Nota Fiscal
        /// </summary>
        public int TipoEmissao { get; set; }
        /// <summary>
        /// Somente para NF-e XML, conterá a chave de acesso, caso não seja fornecido, se deve preencher com `44 zeros`
        /// </summary>
        public string ChaveAcesso { get; set; }
        /// <summary>
        /// Numeração da Nota Fiscal/Cupom/NFC-e caso o campo Tipo de Emissão seja "XML" , o numero da nota deve ser mandado aqui caso contrário o ECF gerara o valor
        /// </summary>
        public int? NumeroNF { get; set; }
        /// <summary>
        /// Série da Nota Fiscal/Cupom/NFC-e caso o campo Tipo de Emissão seja "XML" , o numero da nota deve ser mandado aqui caso contrário o ECF gerara o valor
        /// </summary>
        public string SerieNF { get; set; }
        /// <summary>
        /// Este item pode ser Conteúdo do último campo que identifica o cliente 
        ///  
        ///   XX - Último campo do registro de venda cabeçalho de documento fiscal (Este campo somente será utilizado nos casos que os dados do cliente não forem informados no Bloco F) 
        ///  
        ///  CPF - Nota Fiscal Eletrônica do Consumidor tipo XML os dados do cliente serão gravados no Bloco F, sendo normalmente 11 dígitos válido. 
        ///        Quando cpf não for informado no registro J1, se deverão preencher com 11 zeros 
        ///  
        ///  CNPJ - Nota Fiscal Eletrônica do Consumidor tipo XML, os dados do cliente serão gravados no Bloco F, sendo normalmente 14 dígitos válido. 
        ///         Quando CNPJ não for informado no registro J1, se deverão preencher 14 zeros
        ///  
        ///  IE - Nota Fiscal Eletrônica do Consumidor tipo XML os dados do cliente serão gravados no Bloco F, 
        ///       sendo normalmente 14 dígitos válido. Quando IE não for informado no registro J1, se deverão preencher com 14 zeros
        ///  
        ///  
        /// NOTA: Regras de identificação xxxx, cpf, ou cnpj é processada via Bloco F e J1, casos onde não existe este campo, os mesmo dados podem ser processados via Bloco Z J4 com flag de Resposta Solicitada = 2
        /// </summary>
        public string DocumentoCliente { get; set; }
        /// <summary>
        /// Evidência do Registro Pai
        /// * Somente se deve preencher quantos houver registros J2 gerados para este J1 processado.
        /// * Conteúdo = número de registros J2 gerados;
        /// * Default: 0 se o campo estiver vazio
        /// </summary>
        public int QuantidadeRegistrosEvidencia { get; set; }
        /// <summary>
        /// Cliente do Documento (Opcional, W_Clientes)
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_Clientes { get; set; }
        /// <summary>
        /// Chave do documento
        /// </summary>
        [JsonIgnore]
        public int? ChaveTAB_Notas { get; set; }
    }
}
