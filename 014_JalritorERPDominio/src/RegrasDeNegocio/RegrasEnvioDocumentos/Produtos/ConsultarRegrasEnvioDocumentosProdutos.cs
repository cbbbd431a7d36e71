/*
 * Builds a query that lists the products linked to one document-sending rule. It joins each link
 * row in TAB_RegrasEnvioDocumentosProdutos to its product to get the description. The query is
 * deferred and runs against this instance's context only when enumerated, so that context must
 * still be usable at that point.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Produtos
{
    using Entidades;
    using Repositorio;
    using System.Linq;

    public class ConsultarRegrasEnvioDocumentosProdutos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// With no argument a new context is created for this instance; passing one lets this query
        /// see changes made, but not yet saved, by the write classes that share it.
        /// </summary>
        public ConsultarRegrasEnvioDocumentosProdutos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ProdutosRegrasEnvioDocumentos> CarregarDadosProdutos(int codRegrasEnvioDocumentos)
        {
            // The inner join drops link rows whose product is missing. Rows are ordered by the
            // link key, not by product.
            IQueryable<MV_ProdutosRegrasEnvioDocumentos> dados = from rprod in _db.TAB_RegrasEnvioDocumentosProdutos
                                                                 join prod in _db.TAB_Produtos
                                                                 on rprod.CodProdutos equals prod.Cod
                                                                 where rprod.CodRegrasEnvioDocumentos == codRegrasEnvioDocumentos
                                                                 orderby rprod.Cod
                                                                 select new MV_ProdutosRegrasEnvioDocumentos
                                                                 {
                                                                     Cod = rprod.Cod,
                                                                     CodProdutos = prod.Cod,
                                                                     Descricao = prod.Descricao,
                                                                 };

            return dados;
        }
    }
}
