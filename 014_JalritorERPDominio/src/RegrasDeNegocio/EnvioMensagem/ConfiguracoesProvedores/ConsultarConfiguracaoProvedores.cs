/*
 * Builds a deferred query of provider configurations, projected into MV_ConfiguracaoProvedores.
 * The query can be filtered by provider type and is sorted by a column key coming from the caller.
 * Nothing runs against the database until the returned IQueryable is enumerated, so callers can
 * still page or filter it further. The projection copies only a subset of columns, which makes the
 * result fit for listing but not for editing.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Data;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores
{
    public class ConsultarConfiguracaoProvedores
    {
        private DataBaseEntities _db;

        public ConsultarConfiguracaoProvedores(DataBaseEntities db = null)
        {
            _db = db != null ? db : new DataBaseEntities();
        }

        /// <summary>
        /// The ordem key must match one of the case labels exactly. Any direction other than
        /// Ascending sorts descending.
        /// </summary>
        public IQueryable<MV_ConfiguracaoProvedores> CarregarDados(MV_FiltrosConsulta mvFiltros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Only Cod, Descricao, EnvioSMSLongo, TipoAmbiente and TipoProvedor are filled. Senha,
            // Token, Usuario and the other credential properties stay null in every result.
            var queryConfiguracaoProvedores = _db.TAB_ConfiguradorProvedores.AsQueryable().Select(confP => new MV_ConfiguracaoProvedores
            {
                Cod = confP.Cod,
                Descricao = confP.Descricao,
                EnvioSMSLongo = confP.HabilitarEnvioSMSLongo,
                TipoAmbiente = confP.TipoAmbiente,
                TipoProvedor = confP.TipoProvedor
            }); ;

            // A null filter object or a null Provedor leaves the query unfiltered.
            if (mvFiltros?.Provedor != null)
                queryConfiguracaoProvedores = queryConfiguracaoProvedores.Where(x => x.TipoProvedor == mvFiltros.Provedor);

            // For example, "Descricao" with Ascending sorts by description A to Z. "descricao" in
            // lower case, an empty string or null falls through to the default.
            switch (ordem)
            {
                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderBy(x => x.Descricao);
                    else
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderByDescending(x => x.Descricao);
                    break;
                case "Provedor":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderBy(x => x.TipoProvedor);
                    else
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderByDescending(x => x.TipoProvedor);
                    break;
                case "Ambiente":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderBy(x => x.TipoAmbiente);
                    else
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderByDescending(x => x.TipoAmbiente);
                    break;
                case "EnvioLongo":
                    if (direcaoOrdem == SortDirection.Ascending)
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderBy(x => x.EnvioSMSLongo);
                    else
                        queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderByDescending(x => x.EnvioSMSLongo);
                    break;
                default:
                    // Without a recognized key the newest codes come first, whatever direction was
                    // given.
                    queryConfiguracaoProvedores = queryConfiguracaoProvedores.OrderByDescending(x => x.Cod);
                    break;
            }

            return queryConfiguracaoProvedores;
        }
    }
}
