using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades;
using System.Collections.Generic;
using System.Linq;
using System.Data.Entity.Core.Objects;
using System.Data.Entity;
using System.Collections.ObjectModel;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public partial class Indicadores
    {
        #region Variaveis
        /// <summary>
        /// Conexão com o BD
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Parametros para montagem dos indicadores
        /// </summary>
        private MV_ParametrosMontaIndicadores _parametros;
        /// <summary>
        /// registro de palavras reservadas para uso dos filtros do painel
        /// </summary>
        private ReadOnlyCollection<string> _palavrasReservadas { get; } = new ReadOnlyCollection<string>(new string[]
        {
            "$FiltroPeriodo(", //filtro de periodo
            "$FiltroDataInicial(", //filtro de Data Inicial
            "$FiltroDataFinal(", //filtro de Data Final
            "$FiltroTabelaPreco(", //filtro de Tabela de Preço
            "$FiltroNatureza(", //filtro de Natureza
            "$FiltroEmpresa(", //filtro de Empresa
            "$FiltroVendedor(", //filtro de Vendedor
            "$FiltroBancos(", //filtro de Bancos
            "$FiltroUsuarioAtivo(" //filtro de usuario Ativo
        });
        #endregion

        #region Construtor
        /// <summary>
        /// A null context makes this instance open its own DataBaseEntities; otherwise the caller's
        /// context is used.
        /// </summary>
        public Indicadores(DataBaseEntities db)
        {
            //instacia a conexão com o bd
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        #endregion

        #region Métodos
        /// <summary>
        /// Método Utilizado para setar e montar os Filtros dos indicadores por paramentros.
        /// </summary>
        /// <param name="parametros">instancia do objeto MV_ParametrosMontaIndicadores para os parametros dos filtros.</param>
        /// <returns>retorna o objeto de indicadores instanciado para utilizar o desing patter F</returns>
        public Indicadores asParametros(MV_ParametrosMontaIndicadores parametros)
        {
            // Parametros must be set before MontaIndicadores, since both queries read _parametros;
            // a null argument throws on the next line.
            _parametros = parametros;

            //passar filtros
            _parametros.FiltrosParametrosPersonalizados = RetornaFiltrosParametros();

            // Returning this allows chaining, e.g. new
            // Indicadores(db).asParametros(p).MontaIndicadores().
            return this;
        }
        /// <summary>
        /// Método que monta os indicadores do Painel especifico paramentrizado.
        /// </summary>
        /// <returns>Retorna uma lista de indicadores montados para a visualização na tela.</returns>
        public List<Indicador> MontaIndicadores()
        {
            List<Indicador> retorno = new List<Indicador>();
            #region Graficos
            // Graph indicators are added first, then text boxes, so the output keeps that order.
            List<Indicador> indicadoresGrafico = MontaIndicadoresGraficos();
            // Both builders return null instead of an empty list, so the null-conditional count is
            // what skips them.
            if (indicadoresGrafico?.Count > 0)
                retorno.AddRange(indicadoresGrafico);
            #endregion

            #region Textos
            List<Indicador> indicadoresTexto = MontaIndicadoresTextos();
            if (indicadoresTexto?.Count > 0)
                retorno.AddRange(indicadoresTexto);
            #endregion

            // Callers get null, never an empty list, when neither kind exists.
            return retorno.Count > 0 ? retorno : null;
        }

        /// <summary>
        /// Método que monta indicadores graficos (Grafico de linha ou duas barras).
        /// </summary>
        /// <returns></returns>
        public List<Indicador> MontaIndicadoresGraficos()
        {
            List<Indicador> montaIndicadores = new List<Indicador>();
            // The left join can yield one row per sharing record; grouping by Cod keeps a single
            // row per indicator. The first three branches need the current user to be the creator
            // on this dashboard. The last branch admits every indicator on the dashboard when the
            // user is linked to the dashboard itself, whoever created it.
            var indicadores = (from ind in _db.TAB_IndicadoresNew
                               join indComp in _db.TAB_IndicadoresNewUsuarios on ind.Cod equals indComp.CodIndicadoresNew into ps
                               from indComp in ps.DefaultIfEmpty()
                               where (ind.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards && ind.CodUsuariosCriador == _parametros.CodUsuarioAcessando && indComp.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards && indComp.CodUsuarios == _parametros.CodUsuarioAcessando) ||
                              (ind.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards && ind.CodUsuariosCriador == _parametros.CodUsuarioAcessando && indComp.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards) ||
                              (ind.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards && ind.CodUsuariosCriador == _parametros.CodUsuarioAcessando && indComp.CodUsuarios == _parametros.CodUsuarioAcessando) ||
                              (_db.TAB_IndicadoresNewDashboardsUsuarios.Where(x => x.CodUsuarios == _parametros.CodUsuarioAcessando && x.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards).Any() && ind.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards)
                               group ind by ind.Cod into g
                               select g.FirstOrDefault()).ToList();

            // Null here signals that no graph indicator was found, and MontaIndicadores checks for
            // it.
            if (indicadores.Count == 0)
                return null;

            foreach (TAB_IndicadoresNew indicador in indicadores)
            {
                // Graphs carry a generated Script and the threshold fields; Fonte is left empty
                // for them.
                montaIndicadores.Add(new Indicador
                {
                    Cod = indicador.Cod,
                    Titulo = indicador.Titulo,
                    Descricao = indicador.Descricao,
                    TipoIndicador = TipoIndicador.Grafico,
                    Script = MontaIndicador(indicador),
                    Tamanho = indicador.Tamanho,
                    Fonte = "",
                    CorBackground = indicador.CorBackground,
                    CorFonteTitulo = indicador.CorDaFonteTitulo,
                    LimiarInferiorNumeroLinha = indicador.LimiarInferiorNumeroLinha,
                    LimiarSuperiorNumeroLinha = indicador.LimiarSuperiorNumeroLinha,
                    AliasLimiarLinha = indicador.AliasLimiarLinha,
                    CorLimiarInferiorLinha = indicador.CorLimiarInferiorLinha,
                    CorLimiarLinha = indicador.CorLimiarLinha,
                    CorLimiarSuperiorLinha = indicador.CorLimiarSuperiorLinha,
                    JSExecutar = indicador.JSExecutar
                });
            }
            return montaIndicadores;
        }

        /// <summary>
        /// Método que retorna indicadores do tipo textos (Para visualização de Totais).
        /// </summary>
        /// <returns></returns>
        public List<Indicador> MontaIndicadoresTextos()
        {
            List<Indicador> montaIndicadores = new List<Indicador>();

            // Text boxes are filtered by dashboard alone, with no user condition, so anyone who
            // opens the dashboard gets them all.
            var indicadores = _db.TAB_IndicadoresNewDashboardsTextos.Where(x => x.CodIndicadoresNewDashboards == _parametros.CodIndicadoresNewDashboards).ToList();

            if (indicadores.Count == 0)
                return null;

            foreach (TAB_IndicadoresNewDashboardsTextos indicador in indicadores)
            {
                // The box text goes into Titulo; there is no Script and Descricao is empty.
                montaIndicadores.Add(new Indicador
                {
                    Cod = indicador.Cod,
                    Titulo = indicador.Texto,
                    Descricao = "",
                    TipoIndicador = TipoIndicador.Texto,
                    Tamanho = indicador.Tamanho,
                    Fonte = indicador.Fonte
                });
            }
            return montaIndicadores;
        }
        #endregion
    }
}
