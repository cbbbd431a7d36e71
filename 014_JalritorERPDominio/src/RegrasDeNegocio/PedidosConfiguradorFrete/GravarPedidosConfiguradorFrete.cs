using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosConfiguradorFrete.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosConfiguradorFrete
{
    /// <summary>
    /// Classe responsável por gravar as informações de uma Configuração Intervalo Valor Frete.
    /// </summary>
    public class GravarPedidosConfiguradorFrete
    {
        private DataBaseEntities db;

        /// <summary>
        /// Inicializando a base de dados.
        /// </summary>
        /// <param name="db"></param>
        public GravarPedidosConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Método responsável por inserir ou atualizar as informações de uma Configuração Intervalo Valor Frete.
        /// </summary>
        /// <param name="pedidosConfiguradorFrete">Entidade a ser criada ou editada.</param>
        /// <param name="persisteEntidade">Informa se o contexto deve ser persistido.</param>
        /// <returns>Retorna a Entidade persistida</returns>
        public TAB_PedidosConfiguradorFrete Gravar(MV_PedidosConfiguradorFrete pedidosConfiguradorFrete, bool persisteEntidade)
        {
            // A new entity is used for insertion; with Edit set it is replaced by the stored row,
            // which must exist.
            var pedido = new TAB_PedidosConfiguradorFrete();
            var tipoValidacao = TipoDeValidacao.Insercao;

            try
            {
                if (pedidosConfiguradorFrete.Edit == true)
                {
                    tipoValidacao = TipoDeValidacao.Atualizacao;
                    pedido = db.TAB_PedidosConfiguradorFrete.Find(pedidosConfiguradorFrete.Cod);
                    if (pedido == null)
                        throw new RegraDeNegocioException("Configuração de Intervalo de Frete não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }

                pedido.IntervaloInicialValorPedido = pedidosConfiguradorFrete.IntervaloInicialValorPedido;
                pedido.IntervaloFinalValorPedido = pedidosConfiguradorFrete.IntervaloFinalValorPedido;
                pedido.ValorFrete = pedidosConfiguradorFrete.ValorFrete;

                // Validation runs after the new values are copied, so the range and freight rules
                // are checked against the values being saved.
                pedido.Validar(tipoValidacao, db);

                if (pedidosConfiguradorFrete.Edit == true)
                    db.Entry(pedido).State = System.Data.Entity.EntityState.Modified;
                else
                    db.TAB_PedidosConfiguradorFrete.Add(pedido);

                // With persisteEntidade false the change is only tracked, and the caller must call
                // SaveChanges on the same context to save it.
                if (persisteEntidade)
                    db.SaveChanges();

                return pedido;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and keeps the original as the inner exception;
                // other exception types pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
