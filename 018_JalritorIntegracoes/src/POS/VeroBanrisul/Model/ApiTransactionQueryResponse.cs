/*
 * Shape of a Vero/Banrisul transaction query reply. The transaction details sit under Dados, and
 * most of them arrive as strings.
 */
namespace Jalritor.Integracoes.POS.VeroBanrisul.Model
{
    public class ApiTransactionQueryResponse
    {
        public ApiTransactionQueryResponseObject Dados { get; set; }
    }

    public class ApiTransactionQueryResponseObject
    {
        public string status { get; set; }
        /// <summary>
        /// Amount is the only numeric detail field; installments and the dates stay as raw text, so
        /// callers must parse them themselves.
        /// </summary>
        public int amount { get; set; }
        public string transaction_name { get; set; }
        public string installments { get; set; }
        public string card_brand { get; set; }
        public string card_pan { get; set; }
        public string auth_code { get; set; }
        public string nsu { get; set; }
        public string receipt_store { get; set; }
        public string receipt_client { get; set; }
        public string date_created { get; set; }
        public string date_started { get; set; }
        public string date_ended { get; set; }
    }
}
