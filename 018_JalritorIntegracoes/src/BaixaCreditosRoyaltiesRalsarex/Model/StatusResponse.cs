/*
 * Reply to a status query: overall status, entries and a message; callers read only the first
 * entry.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class StatusResponse
    {
        public string status { get; set; }
        public List<Result> result { get; set; }
        public string message { get; set; }
    }
}
