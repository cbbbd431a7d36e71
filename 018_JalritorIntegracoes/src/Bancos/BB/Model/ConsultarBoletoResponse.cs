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
}
