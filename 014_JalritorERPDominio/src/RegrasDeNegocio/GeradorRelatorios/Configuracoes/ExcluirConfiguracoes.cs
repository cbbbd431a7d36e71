using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes
{
    public class ExcluirConfiguracoes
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
        public ExcluirConfiguracoes(DataBaseEntities db = null)
        {
            //caso não seja enviado dbEntities, então ele cria um novo
            if (db != null) this._db = db; else this._db = new DataBaseEntities();
        }
        #endregion

        /// <summary>
        /// Exclui um registro do GeradorRelatorios a partir do código informando.
        /// </summary>
        /// <param name="codGeradorRelatorios">Código da configuração.</param>
        /// <param name="persisteEntidade">Gets or sets a flag que indica se a entidade deverá ser persistida no banco de dados.</param>
        public void Excluir(int codGeradorRelatorios, bool persisteEntidade = true)
        {
            // Find returns null for an unknown code, and the overload below turns that into a
            // RegraDeNegocioException.
            TAB_GeradorRelatorios tabGeradorRelatorios = this._db.TAB_GeradorRelatorios.Find(codGeradorRelatorios);
            this.Excluir(tabGeradorRelatorios, persisteEntidade);
        }

        /// <summary>
        /// Exclui um registro do GeradorRelatorios a partir do código informando.
        /// </summary>
        /// <param name="tabGeradorRelatorios">Configuração do gerador de relatórios.</param>        
        /// <param name="persisteEntidade">Gets or sets a flag que indica se a entidade deverá ser persistida no banco de dados.</param>
        public void Excluir(TAB_GeradorRelatorios tabGeradorRelatorios, bool persisteEntidade)
        {
            if (tabGeradorRelatorios == null)
                throw new RegraDeNegocioException("Configuração do gerador de relatórios não encontrada para ser excluída.");

            /*número necessário para a exclusão do menu caso exista*/
            int codMenu = 1000000 + tabGeradorRelatorios.Cod;

            // caso a finalidade seja gerar uma nova tela no menu na tela de impressões ele exclui o menu caso exista
            // (read before the validation, which queues the versions for removal with the report)
            bool possuiMenu = tabGeradorRelatorios.Finalidade == GeradorRelatoriosFinalidade.NovaTelaMenu && tabGeradorRelatorios.TAB_GeradorRelatoriosVersoes.Any(x =>( x.Status == StatusVersaoGeradorRelatorios.Producao || x.Status == StatusVersaoGeradorRelatorios.Homologacao));

            // Validation for deletion runs before Remove, so if it throws, nothing has been marked
            // for deletion.
            tabGeradorRelatorios.Validar(TipoDeValidacao.Exclusao, this._db);
            this._db.TAB_GeradorRelatorios.Remove(tabGeradorRelatorios);

            if (possuiMenu)
            {
                Menu menu = new Menu(this._db);
                // The menu code uses the same one-million offset as RegistrarMenu, so this removes
                // the entry created there.
                menu.ExcluirMenu(codMenu, false);
            }
             
            // With persisteEntidade false, the removal stays pending in the shared context until
            // the caller saves. This lets ExcluirTodos delete several configurations with a single
            // SaveChanges.
            if (persisteEntidade) this._db.SaveChanges();
        }

        /// <summary>
        /// Exclui todas as configurações do gerador de relatórios do usuário logado.
        /// </summary>
        /// <param name="persisteEntidade">Gets or sets a flag que indica se a entidade deverá ser persistida no banco de dados.</param>
        public void ExcluirTodos(bool persisteEntidade)
        {
            // Only configurations owned by the session user are deleted. ToList loads them first,
            // so the query is not being enumerated while items are removed.
            List<TAB_GeradorRelatorios> configuracoes = this._db.TAB_GeradorRelatorios.Where(ger => ger.CodUsuarios == this._db.SessionUser.Cod).ToList();

            // Each deletion is deferred. If one validation throws, the final SaveChanges is never
            // reached by this call.
            configuracoes.ForEach((conf) => this.Excluir(conf, false));

            if (persisteEntidade) this._db.SaveChanges();
        }
    }
}
