using Newtonsoft.Json;
using Jalritor.Util;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record R04 is a receipt header. It is always sent as not cancelled, with no surcharge
    /// cancellation, with "V" indicators and with order indicator "A", because all of these are
    /// getter-only constants. ValorTotalLiquido must equal ValorSubtotal minus ValorDesconto plus
    /// ValorAcrescimo.
    /// </summary>
    public class RegistroR04
    {
        /// <summary>
        /// Número de Fabricação do ECF
        /// </summary>
        public string NumeroFabricacaoECF { get; set; }
        /// <summary>
        /// Flag que Indica se o Registro Diz Respeito a Memória Fiscal
        /// </summary>
        public bool MFAdicional { get; set; }
        /// <summary>
        /// Modelo do ECF
        /// </summary>
        public string ModeloECF { get; set; }
        /// <summary>
        /// Número do Usuário PAF-ECF
        /// Fixo no 1
        /// </summary>
        public int NumeroUsuario { get; set; }
        /// <summary>
        /// Contador de Cupomfiscal +1
        /// </summary>
        public int CCF { get; set; }
        /// <summary>
        /// Contador Sequencial de Redução Z Acumulado Incremente a cada nova Impressão (+1)
        /// </summary>
        public int ContadorOrdemOperacao { get; set; }
        /// <summary>
        /// Data de Emissão do Documento
        /// </summary>
        public string DataEmissao
        {
            // A non-nullable source date, so a value left unset is formatted as DateTime.MinValue.
            get { return FormatHelper.Data(this._DataEmissao); }
        }
        /// <summary>
        /// Data de Emissão
        /// </summary>
        [JsonIgnore]
        public DateTime _DataEmissao { get; set; }
        /// <summary>
        /// Valor Subtotal
        /// </summary>
        public decimal ValorSubtotal { get; set; }
        /// <summary>
        /// Valor do desconto incidente sobre o subtotal do cupom fiscal
        /// </summary>
        public decimal ValorDesconto { get; set; }
        /// <summary>
        /// Tipo do desconto a ser aplicado
        /// * V – Desconto em Valor 
        /// * P – Desconto em Percentual 
        /// Caso o campo [R4.6] for igual a "0.00" informar o valor "V" neste campo
        /// </summary>
        public string IndicadorDesconto { get { return "V"; } }
        /// <summary>
        /// Valor do acréscimo incidente sobre o subtotal do cupom fiscal
        /// </summary>
        public decimal ValorAcrescimo { get; set; }
        /// <summary>
        /// Tipo do acréscimo a ser aplicado
        /// * V – Acréscimo em Valor 
        /// * P – Acréscimo em Percentual 
        /// 
        /// Caso o campo [R4.8] for igual a "0.00" informar o valor "V" neste campo
        /// </summary>
        public string IndicadorAcrescimo { get { return "V"; } }
        /// <summary>
        /// Valor Total Líquido do Documento ([R4.5] – [R4.6] + [R4.8]) 
        /// </summary>
        public decimal ValorTotalLiquido { get; set; }
        /// <summary>
        /// Indicador de Cancelamento do Cupom Fiscal – O campo deve ser informado com valor "N" ParaRegistros R4 de venda o calterio, tratamos os cancelamentos no registro de detalhes
        /// </summary>
        public bool Cancelado { get { return false; } }
        /// <summary>
        /// Valor do Cancelamento/Desconto do Acréscimo no Cupom Fiscal campo deve ser informado com valor "0.00"
        /// </summary>
        public decimal ValorCancelamentoAcrescimo { get { return 0M; } }
        /// <summary>
        /// Indicador de Ordem dos Acréscimos/Descontos no R04.
        /// </summary>
        public string IndicadorOrdemAcrescimoDesconto { get { return "A"; } }
        /// <summary>
        /// Nome do Cliente caso tenha
        /// </summary>
        public string NomeCliente { get; set; }
        /// <summary>
        /// Documento do cliente sem pontuação
        /// </summary>
        public string DocumentoCliente { get; set; }
    }
}
