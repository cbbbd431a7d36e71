/*
 * Shapes an error reply: message, timestamp, HTTP status and URL, plus a list of field errors,
 * each with its own message.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    internal class ErroResponse
    {
        public string message { get; set; }
        public long timestamp { get; set; }
        public string httpStatus { get; set; }
        public string url { get; set; }
        public List<ErrorBody> body { get; set; }
    }

    internal class ErrorBody
    {
        public string Fields { get; set; }
        public string message { get; set; }
    }
}
