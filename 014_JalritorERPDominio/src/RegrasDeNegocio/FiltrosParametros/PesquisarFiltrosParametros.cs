/*
 * Reads customized filter/parameter records from TAB_FiltrosParametrosPersonalizados. Records can
 * be looked up by key, by user and origin, by report version or by dashboard indicator. Pesquisar
 * raises a business-rule exception when a key is missing. RetornaFiltrosParametros copies a loaded
 * record into an MV_FiltrosParametros view model. Every method uses the one context chosen in the
 * constructor, so the records they return are tracked by that context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros
{
    public class PesquisarFiltrosParametros
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Keeps the caller's context when given one, so its session user and change tracking are
        /// shared. Otherwise it creates a new DataBaseEntities.
        /// </summary>
        public PesquisarFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Looks the record up by primary key with Find, which can return an entity the context
        /// already tracks without querying. When nothing is found it throws RegraDeNegocioException
        /// rather than returning null, so callers always get a record.
        /// </summary>
        public TAB_FiltrosParametrosPersonalizados Pesquisar(int codFiltroParametro, OrigemFiltrosParametros origem)
        {
            var filtroParametro = _db.TAB_FiltrosParametrosPersonalizados.Find(codFiltroParametro);

            if (filtroParametro == null)
            {
                string mensagem = string.Empty;

                // The message depends on the origin of the search: report generator, dashboard, or
                // a generic text for any other value.
                switch (origem)
                {
                    case OrigemFiltrosParametros.GeradorRelatorios:

                        mensagem = "Filtro/parâmetro do gerador de relatórios não encontrado, realize a pesquisa novamente.";

                        break;

                    case OrigemFiltrosParametros.IndicadoresDashboards:

                        mensagem = "Filtro do dashboard não encontrado, realize a pesquisa novamente.";

                        break;

                    default:

                        mensagem = "Filtro/parâmetro não encontrado, realize a pesquisa novamente.";

                        break;
                }

                throw new RegraDeNegocioException(mensagem);
            }
            return filtroParametro;
        }

        /// <summary>
        /// Returns the records owned by a user that are not tied to a dashboard indicator and match
        /// the origin. By default the origin is the report generator.
        /// </summary>
        public List<TAB_FiltrosParametrosPersonalizados> RetornaFiltrosParametrosPendentes(int codUsuarios = 0, OrigemFiltrosParametros origem = OrigemFiltrosParametros.GeradorRelatorios)
        {
            // Zero stands for "current user", so the code comes from the context's SessionUser.
            // For example, calling with no arguments searches the logged-in user's
            // report-generator records.
            if (codUsuarios == 0)
                codUsuarios = _db.SessionUser.Cod;

            return _db.TAB_FiltrosParametrosPersonalizados.Where(grfp => grfp.CodUsuarios == codUsuarios &&
                                                                         grfp.CodIndicadoresNewDashboards == null &&
                                                                         origem == grfp.Origem).ToList();
        }

        /// <summary>
        /// The records are matched only by report version code. With the default 0, it returns only
        /// rows whose version code equals 0.
        /// </summary>
        public List<TAB_FiltrosParametrosPersonalizados> RetornaFiltrosParametrosVersao(int codVersao = 0)
        {
            return _db.TAB_FiltrosParametrosPersonalizados.Where(grfp => grfp.CodGeradorRelatoriosVersoes == codVersao).ToList();
        }

        /// <summary>
        /// Returns every record linked to the given dashboard indicator code, regardless of user or
        /// origin.
        /// </summary>
        public List<TAB_FiltrosParametrosPersonalizados> PesquisaPorIndicadorDashboard(int codIndicadoresNewDashboards)
        {
            return _db.TAB_FiltrosParametrosPersonalizados.Where(pcc => pcc.CodIndicadoresNewDashboards == codIndicadoresNewDashboards).ToList();
        }

        /// <summary>
        /// Copies the record's fields one by one into a new view model; nothing is read from the
        /// database. A null argument throws NullReferenceException.
        /// </summary>
        public Entidades.MV_FiltrosParametros RetornaFiltrosParametros(TAB_FiltrosParametrosPersonalizados tabFiltrosParametrosPersonalizados)
        {
            Entidades.MV_FiltrosParametros mv_FiltrosParametros = new Entidades.MV_FiltrosParametros()
            {
                Cod = tabFiltrosParametrosPersonalizados.Cod,
                CodGeradorRelatoriosVersoes = tabFiltrosParametrosPersonalizados.CodGeradorRelatoriosVersoes,
                CodIndicadoresNewDashboards = tabFiltrosParametrosPersonalizados.CodIndicadoresNewDashboards,
                CodUsuarios = tabFiltrosParametrosPersonalizados.CodUsuarios,
                TipoRegistro = tabFiltrosParametrosPersonalizados.TipoRegistro,
                TipoParametro = tabFiltrosParametrosPersonalizados.TipoParametro,
                Descricao = tabFiltrosParametrosPersonalizados.Descricao,
                Nome = tabFiltrosParametrosPersonalizados.Nome,
                Opcional = tabFiltrosParametrosPersonalizados.Opcional,
                Obrigatorio = tabFiltrosParametrosPersonalizados.Obrigatorio,
                Ordem = tabFiltrosParametrosPersonalizados.Ordem,
                Componente = tabFiltrosParametrosPersonalizados.Componente,
                TipoComponente = tabFiltrosParametrosPersonalizados.TipoComponente,
                TipoCampo = tabFiltrosParametrosPersonalizados.TipoCampo, 
                Operacao = tabFiltrosParametrosPersonalizados.Operacao,
                ConsultaSQLComponentePersonalizado = tabFiltrosParametrosPersonalizados.ConsultaSQLComponentePersonalizado,
                ConsultaSQLParametro = tabFiltrosParametrosPersonalizados.ConsultaSQLParametro,
                SolicitarParametroEmTela = tabFiltrosParametrosPersonalizados.SolicitarParametroEmTela,
                CarregarInscricoesCliente = tabFiltrosParametrosPersonalizados.CarregarInscricoesCliente,
                CarregarGrupoEconomicoCliente = tabFiltrosParametrosPersonalizados.CarregarGrupoEconomicoCliente,
                PermiteMultiplaSelecaoItens = tabFiltrosParametrosPersonalizados.PermiteMultiplaSelecaoItens,
                Origem = tabFiltrosParametrosPersonalizados.Origem,
            };

            return mv_FiltrosParametros;
        }
    }
}
