/*
 * Builds a deferred query that lists diagnostics for a search screen. Each row is projected with
 * its integration codes as strings, filtered by an optional free-text term and ordered by a chosen
 * column. Nothing runs against the database here; the caller enumerates or pages the returned
 * IQueryable.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos
{
    public class ConsultarDiagnostico
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null argument makes the class open its own context; passing one lets this query share
        /// tracking with other classes in the same unit of work.
        /// </summary>
        public ConsultarDiagnostico(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public IQueryable<Entidades.Diagnosticos> CarregarDados(string filtro, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Integration codes come from a correlated subquery per diagnostic so the text filter
            // below can match them too.
            IQueryable<Entidades.Diagnosticos> allDiagnosticos = _db.agrotoxico_TAB_Diagnosticos
                                                .Select(diag => new Entidades.Diagnosticos()
                                                                {
                                                                    Cod = diag.Cod,
                                                                    Descricao = diag.Descricao,
                                                                    NomeComum = diag.NomeComum,
                                                                    CodigoIntegracoes = _db.agrotoxico_TAB_DiagnosticosIntegracoes.Where(x => x.CodDiagnosticos == diag.Cod).Select(x => x.CodigoIntegracao.ToString() ).ToList()
                                                                });

            // Starting from True means an empty or whitespace filter leaves every diagnostic in
            // the result.
            var predicate = LinqKit.PredicateBuilder.True<Entidades.Diagnosticos>();
            if (!string.IsNullOrWhiteSpace(filtro))
            {
                // On the two text columns Contains is a substring match, but on the code list it
                // is exact element equality; filter "12" matches a code "12" but not "123".
                predicate = predicate
                                .And(x => x.Descricao.Contains(filtro) || x.NomeComum.Contains(filtro) || x.CodigoIntegracoes.Contains(filtro) );
            }
            // AsExpandable lets LinqKit expand the predicate composed with And into a form the
            // provider can translate.
            allDiagnosticos = allDiagnosticos.AsExpandable().Where(predicate);

            // Only "Descricao" and "NomeComum" honour direcaoOrdem; any other value, including the
            // empty default, sorts ascending by Descricao.
            switch (ordem)
            {
                case "Descricao":
                    allDiagnosticos = (direcaoOrdem == SortDirection.Ascending) ? allDiagnosticos.OrderBy(x => x.Descricao) : allDiagnosticos.OrderByDescending(x => x.Descricao);
                    break;
                case "NomeComum":
                    allDiagnosticos = (direcaoOrdem == SortDirection.Ascending) ? allDiagnosticos.OrderBy(x => x.NomeComum) : allDiagnosticos.OrderByDescending(x => x.NomeComum);
                    break;
                default:
                    allDiagnosticos = allDiagnosticos.OrderBy(x => x.Descricao);
                    break;
            }

            return allDiagnosticos;
        }
    }
}
