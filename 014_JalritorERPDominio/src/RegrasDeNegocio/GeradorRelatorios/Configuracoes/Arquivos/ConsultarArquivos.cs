/*
 * Builds a deferred query of report-generator files projected into MV_Arquivos, with optional
 * filters and an ordering that always starts with the version code. Filters are combined into a
 * LinqKit predicate that starts from true, and AsExpandable lets the query provider translate that
 * composed expression. Nothing runs here: the caller enumerates or pages the returned IQueryable.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos
{
    public class ConsultarArquivos
    {
        private DataBaseEntities _db;

        public ConsultarArquivos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public IQueryable<MV_Arquivos> CarregarDados(int? codGeradorRelatoriosVersoes, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending, List<int> codArquivos = null)
        {
            var query =
                _db.TAB_GeradorRelatoriosArquivos
                .Select(gra => new MV_Arquivos
                {
                    Cod = gra.Cod,
                    CodGeradorRelatoriosVersoes = gra.CodGeradorRelatoriosVersoes,
                    Descricao = gra.Descricao
                });

            var expression = PredicateBuilder.True<MV_Arquivos>();

            // A null or non-positive version code adds no filter, because null > 0 is false for a
            // nullable int, so files of every version are returned.
            if (codGeradorRelatoriosVersoes > 0)
                expression = expression.And(x => x.CodGeradorRelatoriosVersoes == codGeradorRelatoriosVersoes);

            // A null or empty list also leaves the predicate unchanged, since a null Count
            // compared with 0 is false.
            if (codArquivos?.Count > 0)
                expression = expression.And(x => codArquivos.Contains(x.Cod));

            query = query.AsExpandable().Where(expression);

            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.CodGeradorRelatoriosVersoes).ThenBy(x => x.Cod);
                    }
                    else
                    {
                        query = query.OrderBy(x => x.CodGeradorRelatoriosVersoes).ThenByDescending(x => x.Cod);
                    }
                    break;

                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        query = query.OrderBy(x => x.CodGeradorRelatoriosVersoes).ThenBy(x => x.Descricao);
                    }
                    else
                    {
                        query = query.OrderBy(x => x.CodGeradorRelatoriosVersoes).ThenByDescending(x => x.Descricao);
                    }
                    break;

                // Any other value, including the empty default, sorts by Cod ascending within each
                // version, whatever direcaoOrdem says.
                default:
                    query = query.OrderBy(x => x.CodGeradorRelatoriosVersoes).ThenBy(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
