/*
 * Plain data holders for a payment method (optional ID, description) and request parameters: token
 * plus date range.
 */
namespace Jalritor.Integracoes.VExpenses.Entidades
{
    public class FormaPagamento
    {
        public int? ID { get; set; }
        public string Descricao { get; set; }
    }

    public class Parametros
    {
        public string Token { get; set; }
        public string DataInicial { get; set; }
        public string DataFinal { get; set; }
    }
}
