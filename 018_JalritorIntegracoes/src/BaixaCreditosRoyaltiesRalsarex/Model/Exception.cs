/*
 * Shape the helper parses error text into: result entries with their errors, a message, and plain
 * error and error_description fields.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class Exception
    {
        public List<Result> result { get; set; }
        public string message { get; set; }
        public string error { get; set; }
        public string error_description { get; set; }
    }
}
