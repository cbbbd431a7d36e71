/*
 * Body of a transaction query, carrying the PDV token and a list of transaction tokens.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.POS.VeroBanrisul.Model
{
    public class ApiTransactionQueryequest
    {
        public ApiTransactionQueryequest()
        {
            // The list starts empty, so callers can Add tokens without a null check.
            transactionToken = new List<string>();
        }

        public string pdvToken { get; set; }
        public List<string> transactionToken { get; set; }
    }
}
