/*
 * Order API reply read by GiverHelper. The constructor gives result and error empty default
 * objects, so their counts can be checked even when the JSON omits them.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Giver.Model
{
    internal class OrderResponse
    {
        public OrderResponse()
        {
            result = new List<object>();
            error = new ErrorResponse();
        }

        public bool status { get; set; }
        public List<object> result { get; set; }
        public ErrorResponse error { get; set; }
    }
}
