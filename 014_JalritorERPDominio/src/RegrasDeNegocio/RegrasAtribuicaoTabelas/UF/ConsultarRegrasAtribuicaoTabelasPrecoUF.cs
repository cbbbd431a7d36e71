/*
 * Builds a deferred query of the states linked to one price-table rule, sorted by link key and
 * projecting only the link key and the state value. Nothing is fetched until the caller enumerates
 * it.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF
{
    public class ConsultarRegrasAtribuicaoTabelasPrecoUF
    {
        DataBaseEntities _db;

        public ConsultarRegrasAtribuicaoTabelasPrecoUF(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_RegrasAtribuicaoTabelasPrecosUF> CarregarDadosUF(int codRegras)
        {
            // Filtering, sorting and projection all happen inside the query expression, so they
            // are translated to the database rather than run in memory.
            var query = _db.TAB_RegrasAtribuicaoTabelasPrecoUF.Where(reUF => reUF.CodRegrasAtribuicaoTabelasPreco == codRegras).OrderBy(reUF => reUF.Cod).Select(reUF =>
             new MV_RegrasAtribuicaoTabelasPrecosUF
             {
                 Cod = reUF.Cod,
                 Estado = reUF.Estado
             });
            
            return query;
        }
    }
}
