/*
 * Builds a query that lists the product groups linked to one document-sending rule. It joins each
 * link row in TAB_RegrasEnvioDocumentosProdutosGrupos to its group to get the description, ordered
 * by link key. The query is deferred and runs on this instance's context when enumerated. That
 * context is either passed in and shared, or created by the constructor.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos
{
    using Entidades;
    using Repositorio;
    using System.Linq;

    public class ConsultarRegrasEnvioDocumentosProdutosGrupos
    {
        private DataBaseEntities _db;

        public ConsultarRegrasEnvioDocumentosProdutosGrupos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ProdutosGruposRegrasEnvioDocumentos> CarregarDadosProdutosGrupos(int codRegrasEnvioDocumentos)
        {
            // The inner join drops link rows whose group no longer exists, so the count can be
            // lower than the number of stored links.
            IQueryable<MV_ProdutosGruposRegrasEnvioDocumentos> dados = from rgrup in _db.TAB_RegrasEnvioDocumentosProdutosGrupos
                                                                       join grup in _db.TAB_ProdutosGrupos
                                                                       on rgrup.CodProdutosGrupos equals grup.Cod
                                                                       where rgrup.CodRegrasEnvioDocumentos == codRegrasEnvioDocumentos
                                                                       orderby rgrup.Cod
                                                                       select new MV_ProdutosGruposRegrasEnvioDocumentos
                                                                       {
                                                                           // Cod is the link row key, the value the group
                                                                           // Excluir takes. The group's own key goes to
                                                                           // CodProdutosGrupos.
                                                                           Cod = rgrup.Cod,
                                                                           CodProdutosGrupos = grup.Cod,
                                                                           Descricao = grup.Descricao,
                                                                       };

            return dados;
        }
    }
}
