/*
 * Shape of an error body whose message field gets deserialized.
 */
namespace Jalritor.Integracoes.VExpenses.Model
{
    class ExpensesError
    {
        public string message { get; set; }
    }
}
