/*
 * Reply and request shapes for the create and refund calls: CobResponse wraps a charge with its QR
 * text, Devolucao carries the refund amount as text, and DevolucaoResponse returns its status.
 * ErroResponse and Violacoes describe an error body with a list of per-field violations.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Pix.Model
{
    class CobResponse
    {
        public CobrancaResponse cob { get; set; }
        public string emv { get; set; }
        public string base64 { get; set; }
    }

    class Devolucao
    {
        public string valor { get; set; }
    }

    class DevolucaoResponse
    {
        public string status { get; set; }
    }

    public class ErroResponse
    {
        public string error { get; set; }
        public string error_description { get; set;}
        public string detail { get; set; }
        public int status { get; set; }
        public string title { get; set; }
        public List<Violacoes> violacoes { get; set; }
    }

    public class Violacoes
    {
        public string razao { get; set; }
        public string propriedade { get; set; }
        public string valor { get; set; }
    }
}
