using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes
{
    /// <summary>
    /// Classe utilizada para os métodos de salvar ou atualizar uma configuração.
    /// </summary>
    public class GravarConfiguracoes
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
        public GravarConfiguracoes(DataBaseEntities db = null)
        {
            //caso não seja enviado dbEntities, então ele cria um novo
            if (db != null) this._db = db; else this._db = new DataBaseEntities();
        }
        #endregion

        /// <summary>
        /// Insere ou Atualiza um registro da Configuração de um relatório.
        /// </summary>        
        public TAB_GeradorRelatorios Gravar(MV_Configuracoes mvConfiguracoes, bool persisteEntidade)
        {
            // Starts as a new entity and is replaced by the tracked one when editing.
            TAB_GeradorRelatorios tabGeradorRelatorios = new TAB_GeradorRelatorios();

            TipoDeValidacao tipoValidacao = TipoDeValidacao.Inclusao;

            // A Cod greater than zero means edit. Zero or a negative Cod inserts a new
            // configuration.
            if (mvConfiguracoes.Cod > 0)
            {
                tipoValidacao = TipoDeValidacao.Edicao;
                //se possuir um código de origem é um registro de edição.
                tabGeradorRelatorios = this._db.TAB_GeradorRelatorios.Find(mvConfiguracoes.Cod);
                // Editing a code that no longer exists fails instead of creating a new record.
                if (tabGeradorRelatorios == null) throw new RegraDeNegocioException("Configuração do gerador de relatórios não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
            }
            else
            {
                /*Vincula ao novo registro as versões pendentes do usuário*/
                PesquisarVersao pesquisarVersao = new PesquisarVersao(this._db);
                // Only a new configuration adopts the versions the session user left pending. An
                // edited one keeps its own versions, and either kind also gets Versao when it is
                // set.
                var ts = pesquisarVersao.PesquisarVersoesPendentesUsuario(_db.SessionUser.Cod);
                foreach (var tdgv in ts)
                {
                    tabGeradorRelatorios.TAB_GeradorRelatoriosVersoes.Add(tdgv);
                }
            }

            /*Acrescenta novo registro de versao*/
            if (mvConfiguracoes.Versao != null) tabGeradorRelatorios.TAB_GeradorRelatoriosVersoes.Add(mvConfiguracoes.Versao);

            // Every field is copied from the input, so on edit a null or default value overwrites
            // the stored one.
            tabGeradorRelatorios.Titulo = mvConfiguracoes.Titulo;
            tabGeradorRelatorios.Descricao = mvConfiguracoes.Descricao;
            tabGeradorRelatorios.CodMenuTipos = mvConfiguracoes.CodMenuTipos;
            tabGeradorRelatorios.CodMenuSubTipos = mvConfiguracoes.CodMenuSubTipos;
            tabGeradorRelatorios.ImprimirFiltrosRelatorio = mvConfiguracoes.ImprimirFiltrosRelatorio;
            tabGeradorRelatorios.Finalidade = mvConfiguracoes.Finalidade;
            tabGeradorRelatorios.RelatorioPadrao = mvConfiguracoes.RelatorioPadrao;
            tabGeradorRelatorios.TelaMenu = mvConfiguracoes.TelaMenu;
            tabGeradorRelatorios.PaginasPorFolha = mvConfiguracoes.PaginasPorFolha;
            tabGeradorRelatorios.QuantidadeDeVias = mvConfiguracoes.QuantidadeDeVias;
            tabGeradorRelatorios.GerarUmCodigoPorDocumento = mvConfiguracoes.GerarUmCodigoPorDocumento;
            tabGeradorRelatorios.FormatoPadrao = mvConfiguracoes.FormatoPadrao;
            /*Valida os campos do banco de dados*/
            tabGeradorRelatorios.Validar(tipoValidacao, this._db);
            // Validation runs before the entity is added, so an invalid new configuration never
            // enters the context. Setting the state to Modified marks all its properties for
            // update.
            if (tipoValidacao == TipoDeValidacao.Edicao) this._db.Entry(tabGeradorRelatorios).State = EntityState.Modified;
            else this._db.TAB_GeradorRelatorios.Add(tabGeradorRelatorios);

            // With persisteEntidade false, the insert or update stays pending in the shared
            // context for the caller to save.
            if (persisteEntidade) this._db.SaveChanges();

            // registra o menu Personalizado
            RegistrarMenu registrarMenu = new RegistrarMenu(this._db);
            // Runs after the save. Business-rule failures in the menu are swallowed inside
            // RegistrarMenu, so they do not undo the saved configuration.
            registrarMenu.RegistraRelatorioMenu(tabGeradorRelatorios);

            return tabGeradorRelatorios;
        }
    }
}
