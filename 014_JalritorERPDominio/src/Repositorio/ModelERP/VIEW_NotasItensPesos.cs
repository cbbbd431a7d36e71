
/*
 * Plain settable record of weights, keyed by CodNotasItens, CodProdutos and CodEmpresas.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_NotasItensPesos
    {
        public VIEW_NotasItensPesos()
        {

        }

        public int CodNotasItens { get; set; }

        public int CodProdutos { get; set; }

        public int CodEmpresas { get; set; }

        /// <summary>
        /// Unlike the similar weight records, these weights are plain decimals, so unset values
        /// read as zero.
        /// </summary>
        public decimal PesoBruto { get; set; }

        public decimal PesoLiquido { get; set; }
    }
}
