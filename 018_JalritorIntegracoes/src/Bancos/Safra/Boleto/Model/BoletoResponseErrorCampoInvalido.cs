/*
 * Error body read for HTTP 400. GeraMensagemErro starts with a header line and appends one "-
 * message" line for each entry in fields, taking the text from each entry's message.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class BoletoResponseErrorCampoInvalido : BoletoResponseErrorGenerico
    {
        public string code { get; set; }
        public string message { get; set; }
        public string details { get; set; }
        public List<BoletoResponseErrorCampoInvalidoCampos> fields { get; set; }

        public new string GeraMensagemErro()
        {
            var mensagem = "Os seguintes campos da requisição estão com os valores incorretos:" + System.Environment.NewLine;

            // Two entries with messages a and b give the header, "- a" and "- b", each ending in a
            // newline. A body without fields throws here, and Emitir then uses the raw body.
            fields.ForEach(x => mensagem += x.GeraMensagemErro() + System.Environment.NewLine);

            return mensagem;
        }
    }

    public sealed class BoletoResponseErrorCampoInvalidoCampos : BoletoResponseErrorGenerico
    {
        public string name { get; set; }
        public string message { get; set; }
        public string details { get; set; }
        public string value { get; set; }

        public new string GeraMensagemErro()
        {
            return "- " + message;
        }
    }
}
