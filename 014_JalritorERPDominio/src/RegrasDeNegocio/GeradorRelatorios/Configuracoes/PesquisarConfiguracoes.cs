using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes
{
    /// <summary>
    /// Loads a single configuration by code. A missing one is an error, never a null result.
    /// </summary>
    public class PesquisarConfiguracoes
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
        public PesquisarConfiguracoes(DataBaseEntities db = null)
        {
            //caso não seja enviado dbEntities, então ele cria um novo
            if (db != null) this._db = db; else this._db = new DataBaseEntities();
        }
        #endregion

        /// <summary>
        /// Pesquisa uma configuração Gerador de Relatorios a partir do código informado.
        /// </summary>
        /// <param name="codConfiguracao">Código da configuração.</param>
        public TAB_GeradorRelatorios Pesquisar(int codConfiguracao)
        {
            // Find checks the entities already tracked by the shared context before querying the
            // database. Changes not yet saved through that context are therefore returned.
            TAB_GeradorRelatorios tabGeradorRelatorios = this._db.TAB_GeradorRelatorios.Find(codConfiguracao);
            //2. Verifica se a entidade pesquisada foi encontrada.
            if (tabGeradorRelatorios == null)
                throw new RegraDeNegocioException("Configuração do gerador de relatórios não encontrada, realize a pesquisa novamente.");
            return tabGeradorRelatorios;
        }
    }
}
