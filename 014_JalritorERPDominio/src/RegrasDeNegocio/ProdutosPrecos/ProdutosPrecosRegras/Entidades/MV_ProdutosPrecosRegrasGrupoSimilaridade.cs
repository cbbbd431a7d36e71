/*
 * Holds one similarity group attached to a product price rule, stored as text rather than a code.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades
{
    public class MV_ProdutosPrecosRegrasGrupoSimilaridade
    {
        public int Cod { get; set; }
        public int CodProdutosPrecoRegras { get; set; }
        public string GrupoSimilaridade { get; set; }

        /// <summary>
        /// Internal link to the owning rule row, visible only inside this assembly.
        /// </summary>
        internal Repositorio.ModelERP.TAB_ProdutosPrecosRegras TAB_ProdutosPrecosRegras { get; set; }
    }
}
