using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using System.Web.UI.WebControls;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes
{
    public class ConsultarConfiguracoes
    {
        #region Variáveis Globais
        private DataBaseEntities _db = null;
        #endregion

        #region Construtor
        /// <summary>
        /// Construtor da classe não é permitido a instância direta para vários pontos do sistema
        /// são não totalmente reutilizáveis, deve-se chamar a classe ConfiguraGeradorDeRelatorios e é
        /// solicitada ele que chama a função
        /// </summary>
        public ConsultarConfiguracoes(DataBaseEntities db = null)
        {
            //caso não seja enviado dbEntities, então ele cria um novo
            if (db != null) this._db = db; else this._db = new DataBaseEntities();
        }
        #endregion

        /// <summary>
        /// Carrega os Cards das Configurações da Página
        /// </summary>
        /// <param name="pesquisaTituloDescricao">Gets or sets Titulo ou descrição da pesquisa.</param>
        /// <param name="ordem">Campo da ordenação para a propriedade Ordem.</param>
        /// <param name="direcaoOrdem">Definição da direção para a propriedade DirecaoOrdem.</param>
        public IQueryable<MV_Configuracoes> CarregarDados(string pesquisaTituloDescricao, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending, GeradorRelatoriosTelaMenu pesquisaTelaMenu = GeradorRelatoriosTelaMenu.Todos)
        {

            // The query is only built here, not executed. The filters and ordering below extend
            // the same IQueryable, and Entity Framework runs it when the caller enumerates it.
            var query = this._db.TAB_GeradorRelatorios.Select(gr => new MV_Configuracoes()
            {
                Cod = gr.Cod,
                CodUsuarios = gr.CodUsuarios,
                Descricao = gr.Descricao,
                Titulo = gr.Titulo,
                Finalidade = gr.Finalidade,
                TelaMenu = gr.TelaMenu,
                RelatorioPadrao = gr.RelatorioPadrao
            });

            // A null or empty search text applies no text filter. Otherwise a match in either
            // Titulo or Descricao is enough.
            if (!string.IsNullOrEmpty(pesquisaTituloDescricao))
                query = query.Where(x => x.Titulo.Contains(pesquisaTituloDescricao)
                                            || x.Descricao.Contains(pesquisaTituloDescricao));

            if (pesquisaTelaMenu != GeradorRelatoriosTelaMenu.Todos)
                query = query.Where(x => x.TelaMenu == pesquisaTelaMenu);

            // Ordem must equal the property name exactly, including case.
            switch (ordem)
            {
                case "Cod":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Cod) : query.OrderByDescending(x => x.Cod);
                    break;
                case "Titulo":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Titulo) : query.OrderByDescending(x => x.Titulo);
                    break;
                case "Descricao":
                    query = direcaoOrdem == SortDirection.Ascending ? query.OrderBy(x => x.Descricao) : query.OrderByDescending(x => x.Descricao);
                    break;
                // Any other ordem, including the empty default, sorts by Cod descending and
                // ignores direcaoOrdem.
                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
