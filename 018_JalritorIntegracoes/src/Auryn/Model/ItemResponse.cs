/*
 * Status code, error and message of a reply, plus a list of Error entries.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Model
{
    class ItemResponse
    {
        public int statusCode { get; set; }
        public string error { get; set; }
        public string message { get; set; }
        public List<Error> errors { get; set; }
    }
}
