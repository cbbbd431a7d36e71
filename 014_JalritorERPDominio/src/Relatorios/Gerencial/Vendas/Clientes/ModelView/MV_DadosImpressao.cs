/*
 * Print line for the client sales report, keeping the date, period, margin and share as text and
 * only ValorPeriodo as a number.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes.ModelView
{
    public class MV_DadosImpressao
    {
        public string Cod { get; set; }
        public string Cliente { get; set; }
        public string Telefone { get; set; }
        public string DataUltimaVenda { get; set; }
        public string Periodo { get; set; }
        public decimal ValorPeriodo { get; set; }
        public string Margem { get; set; }
        public string Perc { get; set; }
    }
}
