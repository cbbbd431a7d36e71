/*
 * Builds a query that lists the price types linked to one price-assignment rule. It joins the link
 * rows to the price-type table to pick up each type's description, and orders them by link key.
 * The database context is either passed in or created by the constructor. Nothing is read until
 * the caller enumerates the returned query.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos
{
    public class ConsultarRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
    {
        private Repositorio.DataBaseEntities _db;

        /// <summary>
        /// With no context passed, the class creates its own. Passing one lets this query share a
        /// context with the save and delete classes.
        /// </summary>
        public ConsultarRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }

        public IQueryable<MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos> CarregarDadosProdutosPrecosTipos(int codRegras)
        {
            // The query is only composed here and runs against the database on enumeration, so _db
            // must still be alive then. The inner join drops link rows whose price type has no
            // matching row. A rule with no links yields an empty sequence.
            var dados = from pTipos in _db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
                        join tProdutosPreco in _db.TAB_ProdutosPrecosTipos
                        on pTipos.CodProdutosPrecosTipos equals
                        tProdutosPreco.Cod
                        where pTipos.CodRegrasAtribuicaoTabelasPreco == codRegras
                        orderby pTipos.Cod
                        select new MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos()
                        {
                            Cod = pTipos.Cod,
                            CodProdutosPrecosTipos = tProdutosPreco.Cod,
                            Descricao = tProdutosPreco.Descricao
                        };
            return dados;
        }

    }
}
