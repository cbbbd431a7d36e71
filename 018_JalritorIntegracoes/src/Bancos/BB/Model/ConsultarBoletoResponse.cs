using Jalritor.Integracoes.Bancos.Entidades;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.BB.Model
{
    /// <summary>
    /// Paged lookup result; proximoIndice gives the start of the next page when more records
    /// follow.
    /// </summary>
    class ConsultarBoletoResponse
    {
        public string indicadorContinuidade { get; set; }
        public int quantidadeRegistros { get; set; }
        public int proximoIndice { get; set; }
        public List<BoletoInfo> boletos { get; set; }
    }

    /// <summary>
    /// One boleto of the lookup; dates come as dd.MM.yyyy text.
    /// </summary>
    class BoletoInfo
    {
        public string numeroBoletoBB { get; set; }
        public string dataVencimento { get; set; }
        public string dataMovimento { get; set; }
        public string dataCredito { get; set; }
        public decimal valorAtual { get; set; }
        public decimal valorPago { get; set; }
        public string estadoTituloCobranca { get; set; }
    }

    /// <summary>
    /// One boleto read by its number: its state code (1 open, 6 and 12 settled, 7 written off),
    /// the payer's name and the amounts received with it.
    /// </summary>
    class ConsultarBoletoDetalhadoResponse
    {
        public int codigoEstadoTituloCobranca { get; set; }
        public string nomeSacadoCobranca { get; set; }
        public decimal valorJuroMoraRecebido { get; set; }
        public decimal valorMultaRecebido { get; set; }
        public decimal valorDescontoUtilizado { get; set; }
    }
}
