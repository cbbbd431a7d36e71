/*
 * Holds one input row of a seed production: the parent and product codes, the product name, and a
 * decimal average cost, total value and quantity.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView
{
    public class MV_ProducoesSementesInsumos
    {
        public int CodProducoesSementesInsumos { get; set; }
        public int CodProducoesSementes { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public decimal CustoMedio { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal Quantidade { get; set; }
    }
}
