/*
 * Holds one brand attached to a product price rule, with the brand's code and description.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades
{
    public class MV_ProdutosPrecosRegrasMarcas
    {
        public int Cod { get; set; }
        public int CodProdutosPrecoRegras { get; set; }
        public int CodMarcas { get; set; }
        public string Descricao { get; set; }

        /// <summary>
        /// Internal link to the owning rule row, visible only inside this assembly.
        /// </summary>
        internal Repositorio.ModelERP.TAB_ProdutosPrecosRegras TAB_ProdutosPrecosRegras { get; set; }
    }
}
