using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens
{
    /// <summary>
    /// The lookup is the same for every origem, and origem only chooses the error message.
    /// </summary>
    public class PesquisarFiltrosParametrosItens
    {
        #region Variáveis Globais
        /*Instância do banco de dados*/
        private DataBaseEntities _db = null;
        #endregion

        #region Construtor
        /// <summary>
        /// Construtor da classe não é permitido a instância direta para vários pontos do sistema
        /// são não totalmente reutilizáveis, deve-se chamar a classe ConfiguraGeradorDeRelatorios e é
        /// solicitada ele que chama a função
        /// </summary>
        public PesquisarFiltrosParametrosItens(DataBaseEntities db = null)
        {
            //caso não seja enviado dbEntities, então ele cria um novo
            if (db != null) this._db = db; else this._db = new DataBaseEntities();
        }
        #endregion

        /// <summary>
        /// Pesquisa uma configuração do filtro do gerador de relatorios a partir do código informado.
        /// </summary>
        /// <param name="codFiltrosParametrosItens">Código do filtro do gerador de relatorios.</param>
        /// <param name="origem">Origem da busca, pois existem dois locais que pode ser encontrado esse registro.</param>
        public TAB_FiltrosParametrosPersonalizadosItens Pesquisar(int codFiltrosParametrosItens, OrigemFiltrosParametros origem)
        {
            //1. Tenta encontrar a entidade através do _db.
            TAB_FiltrosParametrosPersonalizadosItens tabFiltrosParametrosItens = this._db.TAB_FiltrosParametrosPersonalizadosItens.Find(codFiltrosParametrosItens);

            //2. Verifica se a entidade pesquisada foi encontrada.
            if (tabFiltrosParametrosItens == null)
            {
                var msg = string.Empty;

                // Origins other than these two still throw, with the message left empty.
                switch (origem)
                {
                    case OrigemFiltrosParametros.GeradorRelatorios:
                        msg = "Item do filtro/parâmetro do gerador de relatórios não encontrado, realize a pesquisa novamente.";
                        break;

                    case OrigemFiltrosParametros.IndicadoresDashboards:
                        msg = "Item do filtro do dashboard não encontrado, realize a pesquisa novamente.";
                        break;
                }

                throw new RegraDeNegocioException(msg);
            }
            // Returns the tracked entity, so any change to it is saved whenever the shared context
            // is saved.
            return tabFiltrosParametrosItens;
        }
    }
}
