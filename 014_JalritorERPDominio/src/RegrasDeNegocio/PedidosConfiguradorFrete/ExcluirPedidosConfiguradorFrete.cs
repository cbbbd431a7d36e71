using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosConfiguradorFrete
{
    /// <summary>
    /// Classe responsável por excluir uma Configuração de Intervalo de valor de Frete.
    /// </summary>
    public class ExcluirPedidosConfiguradorFrete
    {
        private DataBaseEntities db;

        /// <summary>
        /// Inicializando a base de dados.
        /// </summary>
        /// <param name="db"></param>
        public ExcluirPedidosConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Realiza a exclusão da Configuração de intervalo informada.
        /// </summary>
        /// <param name="cod"></param>
        /// <exception cref="RegraDeNegocioException"></exception>
        public void Excluir(int cod)
        {
            // Throws a business error when the code does not exist, so a stale list shows a
            // message rather than failing on removal.
            var config = db.TAB_PedidosConfiguradorFrete.Find(cod);

            if (config == null)
                throw new RegraDeNegocioException("Configuração de intervalo de preço envio de mensagem não encontrada.");

            // Validation for deletion runs before Remove, so a rejected deletion leaves the
            // context unchanged.
            config.Validar(TipoDeValidacao.Delecao, db);

            db.TAB_PedidosConfiguradorFrete.Remove(config);
            db.SaveChanges();
        }
    }
}
