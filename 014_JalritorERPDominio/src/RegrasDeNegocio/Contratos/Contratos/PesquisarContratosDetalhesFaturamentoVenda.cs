using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos
{
    /// <summary>
    /// Regra de pesquisa de detalhamento de faturamento do contrato.
    /// </summary>
    public class PesquisarContratosDetalhesFaturamentoVenda
    {
        /// <summary>
        /// Contexto de acesso a Entidade.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Regra de pesquisa de detalhamento de faturamento do contrato.
        /// </summary>
        /// <param name="db">Conexão fornecida pelo chamador.</param>
        public PesquisarContratosDetalhesFaturamentoVenda(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisar detalhamento de faturamento pelo código da tabela.
        /// </summary>
        /// <param name="cod">Código da tabela TAB_ContratosDetalhesFaturamentoVenda</param>
        public TAB_ContratosDetalhesFaturamentoVenda Pesquisar(int cod)
        {
            // Find returns an entity already tracked by this context without querying, so pending
            // changes in a shared context are visible.
            TAB_ContratosDetalhesFaturamentoVenda contratoDet = _db.TAB_ContratosDetalhesFaturamentoVenda.Find(cod);

            // A missing code is reported as a business exception, never as a null return.
            if (contratoDet == null)
                throw new RegraDeNegocioException("Detalhe de Faturamento pesquisado não foi encontrado.");

            return contratoDet;
        }
    }
}
