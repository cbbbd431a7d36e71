/*
 * Error payload shapes: ErrorData wraps an Error holding message strings.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Model
{
    class Error
    {
        public List<string> Msg { get; set; }
    }

    class ErrorData
    {
        public Error Data { get; set; }
    }
}
