
/*
 * Plain settable record of a balance for each company, product and emission date.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_SaldoVendaEntregaFuturaPeriodo
    {
        public VIEW_SaldoVendaEntregaFuturaPeriodo()
        {

        }

        public int CodEmpresas { get; set; }

        public int CodProdutos { get; set; }

        public System.DateTime DataEmissao { get; set; }

        /// <summary>
        /// A plain decimal, so an unset balance reads as zero.
        /// </summary>
        public decimal Saldo { get; set; }
    }
}
