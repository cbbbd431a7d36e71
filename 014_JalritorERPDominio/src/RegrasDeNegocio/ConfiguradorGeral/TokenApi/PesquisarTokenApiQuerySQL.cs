/*
 * Looks up a token SQL query row either by key alone or by key, type and owning user, throwing a
 * business-rule exception when nothing matches.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi
{
    public class PesquisarTokenApiQuerySQL
    {
        DataBaseEntities _db;
        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public PesquisarTokenApiQuerySQL(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Pesquisar os dados de um token
        /// </summary>
        /// <param name="cod">Código do token</param>
        /// <returns>Retorna o token a ser pesquisado.</returns>
        public TAB_TokenAPIQuerySQL Pesquisar(int cod)
        {
            // Find checks entities already tracked by the context before querying the database.
            TAB_TokenAPIQuerySQL tokenApiQuerySQL = _db.TAB_TokenAPIQuerySQL.Find(cod);
            if (tokenApiQuerySQL == null)
                throw new RegraDeNegocioException("Query SQL pesquisada não foi encontrado.");

            return tokenApiQuerySQL;
        }
        public TAB_TokenAPIQuerySQL Pesquisar(int cod, TipoTokenAPIQuerySQL tipo ,int codUsuario)
        {
            // Joins each query row to its token through CodTokenAPI so the owning user's code can
            // be checked.
            var query = _db.TAB_TokenAPIQuerySQL.Join(_db.TAB_TokenAPI, sql => sql.CodTokenAPI, token => token.Cod, (sql, token) => new { sql, token });
            // All three conditions must hold, for example a matching Cod with the wrong Tipo or
            // another user's token yields null and the exception below.
            TAB_TokenAPIQuerySQL tokenApiQuerySQL = query.Where(h => h.sql.Cod == cod && h.sql.Tipo == tipo && h.token.CodUsuarios == codUsuario).Select(h => h.sql).FirstOrDefault();

            if (tokenApiQuerySQL == null)
                throw new RegraDeNegocioException("Query SQL pesquisada não foi encontrada.");

            return tokenApiQuerySQL;
        }
    }
}
