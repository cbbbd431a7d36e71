/*
 * Query filters. The dates are strings parsed by ConversorHelper.Date, and a CodFuncionarios of
 * zero or less means no employee filter.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses.Entidades
{
    public class MV_Filtros
    {
        public int CodEmpresas { get; set; }
        public int CodFuncionarios { get; set; }
        public string DataInicial { get; set; }
        public string DataFinal { get; set; }
    }
}
