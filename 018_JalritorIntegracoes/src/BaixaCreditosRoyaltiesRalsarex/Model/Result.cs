/*
 * One status entry: creation date, status code, quantity as text, and any errors.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class Result
    {
        public string creation_date { get; set; }
        public string status { get; set; }
        public string quantity { get; set; }
        public List<Errors> errors { get; set; }
    }
}
