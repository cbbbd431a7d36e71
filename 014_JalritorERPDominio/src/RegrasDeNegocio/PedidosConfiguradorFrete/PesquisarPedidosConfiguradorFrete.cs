using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosConfiguradorFrete
{
    /// <summary>
    /// Regras de negocio para pesquisar uma Configuração Intervalo de Valor Frete pelo Código/Identificador presente no Banco de dados
    /// </summary>
    public class PesquisarPedidosConfiguradorFrete
    {
        private DataBaseEntities db;
        public PesquisarPedidosConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Regra de negocio para retornar uma Configuração Intervalo de Valor de Frete pelo Código/Identificador presente no Banco de Dados
        /// </summary>
        /// <param name="cod">Identificador da Configuração a ser pesquisada</param>
        /// <returns>Configuração Intervalo de Valor de Frete com o Identificador informado</returns>
        public TAB_PedidosConfiguradorFrete Pesquisar(int cod)
        {
            // A missing code raises a business error instead of returning null, so callers never
            // need a null check.
            var pedido = db.TAB_PedidosConfiguradorFrete.Find(cod);

            if (pedido == null)
                throw new RegraDeNegocioException("A Configuração de Intervalo de Valor de Frete pesquisada não foi encontrada.");

            return pedido;
        }
    }
}
