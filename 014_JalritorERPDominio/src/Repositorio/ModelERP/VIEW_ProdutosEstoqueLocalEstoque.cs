
/*
 * Plain settable record that links a product, its group and its company to a stock type and a
 * LocalEstoque text.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_ProdutosEstoqueLocalEstoque
    {
        public VIEW_ProdutosEstoqueLocalEstoque()
        {

        }

        public int CodProdutos { get; set; }

        public int CodProdutosGrupos { get; set; }

        public int CodEmpresas { get; set; }

        /// <summary>
        /// Declared as a byte, so it only holds values from 0 to 255.
        /// </summary>
        public byte TipoEstoque { get; set; }

        public string LocalEstoque { get; set; }
    }
}
