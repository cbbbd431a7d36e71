
/*
 * Plain settable record that pairs company, product and client codes with a quantity and an
 * emission date.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes
    {
        public VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes()
        {

        }

        public int CodEmpresas { get; set; }

        public int CodProdutos { get; set; }

        public int CodClientes { get; set; }

        public decimal Quantidade { get; set; }

        /// <summary>
        /// This is not nullable, so an instance whose date was never set holds DateTime.MinValue.
        /// </summary>
        public System.DateTime DataEmissao { get; set; }
    }
}
