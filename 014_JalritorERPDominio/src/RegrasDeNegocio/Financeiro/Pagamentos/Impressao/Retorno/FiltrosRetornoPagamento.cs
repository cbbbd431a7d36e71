/*
 * Holds the filters for the payment return report: Banco is printed, CodBanco picks the bank whose
 * return rows are loaded.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Retorno
{
    public class FiltrosRetornoPagamento
    {
        public int CodEmpresas { get; set; }
        public string Banco { get; set; }
        public int CodBanco { get; set; }
    }
}
