// The producers' grain balance as SQL text, which the inventory's grain branch (Fiscal/Inventario)
// reads through SQLSaldoProdutor.
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos
{
    public partial class Graos
    {
        /// <summary>
        /// The producer's grain balance held by the company: the deposits received from third
        /// parties, less their returns, less the deposited grain the company bought, plus the
        /// purchases to be priced returned. aliasNatureza is the grain nature
        /// (TAB_NaturezaOperacaoGraos), aliasItem the note item. With agrupar the expression sums
        /// the items (for a Group by); otherwise it is one item's signed quantity. Rounded to
        /// casasDecimais places. Example: deposits of 1000 and 500, a return of 200 and a purchase
        /// of 300 give 1000.
        /// </summary>
        public string SQLSaldoProdutor(string aliasNatureza, string aliasItem, bool agrupar, int casasDecimais)
        {
            string quantidade = aliasItem + ".QuantidadeLiquida";
            string saldo =
                  "(Case When isnull(" + aliasNatureza + ".DepositoDeTerceiros,0) = 1 Then " + quantidade + " Else 0 End"
                + " - Case When isnull(" + aliasNatureza + ".DepositoDeTerceirosDevolucao,0) = 1 Or isnull(" + aliasNatureza + ".DevolucaoDeposito,0) = 1 Then " + quantidade + " Else 0 End"
                + " - Case When isnull(" + aliasNatureza + ".Compra,0) = 1 Then " + quantidade + " Else 0 End"
                + " + Case When isnull(" + aliasNatureza + ".CompraFixarDevolucao,0) = 1 Then " + quantidade + " Else 0 End)";

            if (agrupar)
                saldo = "Sum" + saldo;

            return "Round(" + saldo + ", " + casasDecimais + ")";
        }
    }
}
