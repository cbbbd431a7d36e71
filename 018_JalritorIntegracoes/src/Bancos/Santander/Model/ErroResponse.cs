/*
 * Santander error body. Both the plain and the underscore-prefixed fields are kept, and
 * ErrosHelper reads each non-blank one.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Santander.Model
{
    internal class ErroResponse
    {
        public long timestamp { get; set; }
        public string message { get; set; }
        public string httpStatus { get; set; }
        public int errorCode { get; set; }
        public string _message { get; set; }
        public string _details { get; set; }
        public List<ErroResponseErrors> _errors { get; set; }
    }

    internal class ErroResponseErrors
    {
        public string _message { get; set; }
    }
}
