/*
 * Error body from the API: message, error code, HTTP status, and a list of causes, each with its
 * own message.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class Error
    {
        public string message { get; set; }
        public string error { get; set; }
        public int status { get; set; }
        public List<Cause> cause { get; set; }
    }

    internal class Cause
    {
        public string message { get; set; }
    }
}
