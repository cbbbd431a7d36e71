/*
 * Holds one product-to-rule link: the query's output row and the input for adding a new link.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Produtos.Entidades
{
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;

    public class MV_ProdutosRegrasEnvioDocumentos
    {
        public int Cod { get; set; }
        public int CodRegrasEnvioDocumentos { get; set; }
        public int CodProdutos { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// When set, Gravar links through this rule object instead of CodRegrasEnvioDocumentos, so
        /// a rule not yet saved can be linked.
        /// </summary>
        internal TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
    }
}
