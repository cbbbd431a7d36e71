/*
 * Error block of an order response; GiverHelper joins its message entries into one exception text.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Giver.Model
{
    internal class ErrorResponse
    {
        public ErrorResponse()
        {
            message = new List<object>();
        }

        public List<object> message { get; set; }
    }
}
