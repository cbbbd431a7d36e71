using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes
{
    /// <summary>
    /// Creates, updates or removes the menu entry of a configuration whose finalidade is
    /// NovaTelaMenu. Configurations with any other finalidade are left untouched.
    /// </summary>
    internal class RegistrarMenu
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
        public RegistrarMenu(DataBaseEntities db = null)
        {
            //caso não seja enviado dbEntities, então ele cria um novo
            if (db != null) this._db = db; else this._db = new DataBaseEntities();
        }
        #endregion

        /// <summary>
        /// Função que registra menu automaticamente caso ele não exista, caso o acesso seja da tela, caso existe, ele atualiza para não ter duplicidade.
        /// </summary>
        /// <param name="tabGeradorRelatorios"></param>
        public void RegistraRelatorioMenu(TAB_GeradorRelatorios tabGeradorRelatorios)
        {
            // A null configuration is ignored instead of raising an error.
            if (tabGeradorRelatorios == null) return;
            if (tabGeradorRelatorios.Finalidade == GeradorRelatoriosFinalidade.NovaTelaMenu)
            {

                // Only RegraDeNegocioException is caught, so every other exception still reaches
                // the caller. Titulo must not be null, because StartsWith below would then throw
                // an exception this catch does not handle.
                try
                {
                    // The menu code is the configuration Cod plus one million: Cod 42 gives menu
                    // 1000042. ExcluirConfiguracoes derives the same code to remove the entry.
                    Menu menu = new Menu(this._db);
                    // acrescenta 1 milhão ao número do código, garantindo exclusividade na tabela de menu
                    int codMenu = 1000000 + tabGeradorRelatorios.Cod;

                    //coloca apenas relatórios que tenham Produção para acesso no menu, ou versão em Homologação para aplicações em teste controlado
                    if (tabGeradorRelatorios.TAB_GeradorRelatoriosVersoes.Any(x => x.Status == StatusVersaoGeradorRelatorios.Producao || x.Status == StatusVersaoGeradorRelatorios.Homologacao))
                    {

                        // cria o chamada da página

                        string paginaChamar = "RL_RelatoriosPersonalizados.aspx?TipoForm=" + tabGeradorRelatorios.Cod;
                        // Edit is true when a menu row with this code already exists, so saving
                        // the same report again updates one entry instead of duplicating it. A
                        // title "Vendas" gets the tooltip "Relatório Vendas", while "Relatório de
                        // Vendas" is kept as is. A null CodMenuTipos becomes 0.
                        menu.GravarMenu(new MV_Menu
                        {
                            // busca a situação de qual registro existe para verificar se deve atualizar ou gravar
                            Edit = this._db.TAB_Menu.Any(x => x.Cod == codMenu),
                            // o código do menu gerado é a partir de 1 milhão
                            Cod = codMenu,
                            CodMenuSelecionar = 0,
                            Descricao = tabGeradorRelatorios.Titulo,
                            PaginaChamar = paginaChamar,
                            Ativo = true,
                            Visivel = true,
                            Ordem = 1000,
                            ToolTipTop = tabGeradorRelatorios.Titulo.StartsWith("Relatório") ? tabGeradorRelatorios.Titulo : "Relatório " + tabGeradorRelatorios.Titulo,
                            Icone = string.Empty,
                            Imagem = string.Empty,
                            Mosaico = false,
                            CodMenuTipo = tabGeradorRelatorios.CodMenuTipos,
                            CodMenuSubTipo = tabGeradorRelatorios.CodMenuSubTipos

                        }, true);
                    }
                    // caso não tenha versões em Produção, deixa excluir a tela
                    else if (tabGeradorRelatorios.TAB_GeradorRelatoriosVersoes.Any(x => x.Status == StatusVersaoGeradorRelatorios.Edicao))
                    {

                        // Reached only when no version is in Produção or Homologação and at least
                        // one is in Edição. With no versions at all, the menu is neither written
                        // nor removed.
                        menu.ExcluirMenu(codMenu, true);
                    }

                }
                catch (RegraDeNegocioException)
                {
                    // falhas de regra de negócio ao registrar o menu são ignoradas
                }
            }


        }
    }
}
