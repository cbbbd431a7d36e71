/*
 * Builds a sortable query of the SQL definitions linked to one report file, pairing each link row
 * with the name of its definition. The context is either the caller's or one created here. The
 * query is returned unexecuted, so it runs only when enumerated and needs that context still
 * usable.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.ArquivosSQLs.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.ArquivosSQLs
{
    public class ConsultarArquivosSQLs
    {
        private DataBaseEntities _db;

        public ConsultarArquivosSQLs(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public IQueryable<MV_ArquivosSQLs> CarregarDados(int codGeradorRelatoriosArquivos, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Inner join on the link's SQL key against the definition's Cod, so a link whose
            // definition row is missing is dropped rather than returned with an empty name.
            var q = _db.TAB_GeradorRelatoriosArquivosSQLs.Join(_db.TAB_GeradorRelatoriosSQLs,
                                                  gras => gras.CodGeradorRelatoriosSQLs,
                                                  grs => grs.Cod,
                                                  (gras, grs) => new { gras, grs }
                                             ).Where(h => h.gras.CodGeradorRelatoriosArquivos == codGeradorRelatoriosArquivos)
                                             .Select(h => new MV_ArquivosSQLs()
                                             {
                                                 Cod = h.gras.Cod,
                                                 CodGeradorRelatoriosArquivos = h.gras.CodGeradorRelatoriosArquivos,
                                                 CodGeradorRelatoriosSQLs = h.gras.CodGeradorRelatoriosSQLs,
                                                 DefinicoesSQLs = h.grs.Nome,
                                             });
            // Only "DefinicoesSQLs" honours direcaoOrdem, and because that defaults to Descending,
            // passing just the name sorts Z to A; any other value, including the empty default,
            // sorts by Cod ascending.
            switch (ordem)
            {
                case "DefinicoesSQLs":
                    if (direcaoOrdem == SortDirection.Ascending)
                        q = q.OrderBy(x => x.DefinicoesSQLs);
                    else
                        q = q.OrderByDescending(x => x.DefinicoesSQLs);
                    break;

                default:
                    q = q.OrderBy(x => x.Cod);
                    break;
            }
            return q;
        }
    }
}
