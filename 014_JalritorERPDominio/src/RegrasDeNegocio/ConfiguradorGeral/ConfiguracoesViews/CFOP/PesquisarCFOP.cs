using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.ConfiguracoesViews.CFOP
{
    public class PesquisarCFOP
    {
        DataBaseEntities db;

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public PesquisarCFOP(DataBaseEntities db = null)
        {
            // A context passed in is shared with the caller, so the returned entity stays tracked
            // there. Without one, this instance creates its own.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisar os dados de um CFOP.
        /// </summary>
        /// <param name="cod">Código do CFOP.</param>
        /// <returns>Retorna o CFOP a ser pesquisado.</returns>
        public ModelERP.TAB_ConfiguracaoIntegracaoCFOPViews Pesquisar(int cod)
        {
            // Find looks at entities the context already tracks before querying. A missing code
            // throws instead of returning null.
            ModelERP.TAB_ConfiguracaoIntegracaoCFOPViews cfop = db.TAB_ConfiguracaoIntegracaoCFOPViews.Find(cod);
            if (cfop == null)
                throw new RegraDeNegocioException("O CFOP não foi encontrado.");

            return cfop;
        }
    }
}
