/*
 * Deletes report generator versions that have no generator code and were created by the session
 * user. The filters, SQL queries, files and SQL–file links attached to each version are removed
 * with it. Dependent rows are marked for removal before their version. Saving is left to the
 * caller when persisteEntidade is false.
 */
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes
{

    public class ExcluirVersao
    {
        private readonly DataBaseEntities _db;
        public ExcluirVersao(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// With persisteEntidade false, the removals stay pending in the context, so a later
        /// SaveChanges by the caller commits them.
        /// </summary>
        public void ExcluirVersoesPendentesUsuario(bool persisteEntidade)
        {
            var tabGeradorRelatoriosVersoes = _db.TAB_GeradorRelatoriosVersoes
                .Where(x => x.CodUsuariosCriacao == _db.SessionUser.Cod && x.CodGeradorRelatorios == null).ToArray();

            tabGeradorRelatoriosVersoes.ForEach(x => ExcluiRegistroEstrangeirosVersao(x));

            _db.TAB_GeradorRelatoriosVersoes.RemoveRange(tabGeradorRelatoriosVersoes);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Only marks rows for removal and never saves. Each collection is skipped when it is null.
        /// </summary>
        public void ExcluiRegistroEstrangeirosVersao(TAB_GeradorRelatoriosVersoes tabGeradorRelatoriosVersoes)
        {
            #region Filtros

            if (tabGeradorRelatoriosVersoes.TAB_FiltrosParametrosPersonalizados != null)
            {
                _db.TAB_FiltrosParametrosPersonalizados.RemoveRange(tabGeradorRelatoriosVersoes.TAB_FiltrosParametrosPersonalizados);
            }

            #endregion

            #region SQLs


            if (tabGeradorRelatoriosVersoes.TAB_GeradorRelatoriosSQLs != null)
            {
                _db.TAB_GeradorRelatoriosSQLs.RemoveRange(tabGeradorRelatoriosVersoes.TAB_GeradorRelatoriosSQLs);
            }

            #endregion

            #region Arquivos

            if (tabGeradorRelatoriosVersoes.TAB_GeradorRelatoriosArquivos != null)
            {

                // SQL–file links are reached through each file and removed before the files
                // themselves.
                foreach (TAB_GeradorRelatoriosArquivos tabGeradorRelatoriosArquivo in tabGeradorRelatoriosVersoes.TAB_GeradorRelatoriosArquivos)
                {
                    if (tabGeradorRelatoriosArquivo.TAB_GeradorRelatoriosArquivosSQLs != null)
                        _db.TAB_GeradorRelatoriosArquivosSQLs.RemoveRange(tabGeradorRelatoriosArquivo.TAB_GeradorRelatoriosArquivosSQLs);
                }
                _db.TAB_GeradorRelatoriosArquivos.RemoveRange(tabGeradorRelatoriosVersoes.TAB_GeradorRelatoriosArquivos);

            }

            #endregion
        }
    }
}
