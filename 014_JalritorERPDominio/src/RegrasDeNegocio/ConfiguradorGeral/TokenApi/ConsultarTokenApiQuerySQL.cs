/*
 * Returns one page of the SQL query entries attached to a given token as a materialised list, and
 * reports the total count through an out parameter. Rows are filtered by CodTokenApi, projected to
 * MV_TokenApiQuerySQL, sorted, and handed to Paginacao. Its result supplies both the count and the
 * page query that ToList finally executes.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;

using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.TokenApi
{
    public class ConsultarTokenApiQuerySQL
    {
        DataBaseEntities _db;
        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public ConsultarTokenApiQuerySQL(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Carregar a lista de token.
        /// </summary>
        /// <param name="ordem">Ordem da lista.</param>
        /// <param name="direcaoOrdem">Direção da ordem.</param>
        /// <returns>Retorna uma lista paginada de queries SQL do token.</returns>
        public List<MV_TokenApiQuerySQL> CarregarDados(int codTokenApi, int page, int pageSize, out int totalRecords, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // The filter is applied before projection because MV_TokenApiQuerySQL carries no
            // CodTokenApi to filter on later.
            var query = _db.TAB_TokenAPIQuerySQL.Where(q => q.CodTokenAPI == codTokenApi).Select(q => new MV_TokenApiQuerySQL
            {
                Cod = q.Cod,
                Descricao = q.Descricao,
                Tipo = q.Tipo

            });

            // Keys Cod and Descricao take the direction; anything else sorts by Cod ascending
            // regardless of direcaoOrdem.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Cod);
                    else
                        query = query.OrderByDescending(x => x.Cod);
                    break;

                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Descricao);
                    else
                        query = query.OrderByDescending(x => x.Descricao);
                    break;

                default:
                    query = query.OrderBy(x => x.Cod);
                    break;
            }

            // Sorting is applied first so the page is taken from the ordered sequence.
            var dados = new Paginacao<MV_TokenApiQuerySQL>().MontaQuery(query, page, pageSize);
            totalRecords = dados.QuantidadeRegistros;
            // ToList runs the query here, so the caller receives data rather than a deferred
            // query.
            return dados.Query.ToList();
        }

    }
}
