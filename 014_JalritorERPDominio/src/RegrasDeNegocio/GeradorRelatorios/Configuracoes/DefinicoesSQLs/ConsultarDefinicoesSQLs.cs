/*
 * Builds a deferred query of the SQL definitions of one report-generator version, ordered by Cod
 * and projected into MV_DefinicoesSQLs, with the SQLConsulta column mapped to SQLConsultas.
 * AsExpandable lets callers add LinqKit-composed predicates before the query runs.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.DefinicoesSQLs.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.DefinicoesSQLs
{
    public class ConsultarDefinicoesSQLs
    {
        private DataBaseEntities _db;

        public ConsultarDefinicoesSQLs(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public IQueryable<MV_DefinicoesSQLs> CarregarDados(int codGeradorRelatorioVersao)
        {
            // A version code with no definitions yields an empty sequence, not an error.
            var query =
                _db.TAB_GeradorRelatoriosSQLs
                .Where(grs => grs.CodGeradorRelatoriosVersoes == codGeradorRelatorioVersao)
                .OrderBy(grs => grs.Cod)
                .Select(grs => new MV_DefinicoesSQLs
                {
                    Cod = grs.Cod,
                    CodGeradorRelatoriosVersoes = grs.CodGeradorRelatoriosVersoes,
                    Nome = grs.Nome,
                    SQLConsultas = grs.SQLConsulta
                });

            return query.AsExpandable();
        }
    }
}
