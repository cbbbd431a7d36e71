/*
 * Turns a payment view model into a new TAB_PedidosFormasPagamento row with a freshly numbered
 * code and adds it to the context, saving only when asked.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Pagamento.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Pagamento
{
    public class GravarPedidosFormasPagamento
    {
        private DataBaseEntities _db;

        public GravarPedidosFormasPagamento(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// With persistirEntidade false the row stays pending in the context until the caller
        /// saves, which is why a shared context can be passed to the constructor; business-rule
        /// errors come back wrapped in a new RegraDeNegocioException, and others propagate as they
        /// are.
        /// </summary>
        public void Gravar(MV_PedidosFormasPagamento mvPedidosFormasPagamento, bool persistirEntidade)
        {
            try
            {
                // The key comes from NovoCodigoSequencial_Int for the table's Cod column when the
                // row is built, before any save; NSU and TotalParcelaCartao map to columns with
                // different names.
                TAB_PedidosFormasPagamento tabPedidosFormasPagamento = new TAB_PedidosFormasPagamento
                {
                    cod = _db.NovoCodigoSequencial_Int("TAB_PedidosFormasPagamento", "Cod"),
                    CodPedidos = mvPedidosFormasPagamento.CodPedidos,
                    Tipo = mvPedidosFormasPagamento.Tipo,
                    codBancos = mvPedidosFormasPagamento.CodBancos,
                    codBandeirasCartao = mvPedidosFormasPagamento.CodBandeirasCartao,
                    CodMeiosPagamentos = mvPedidosFormasPagamento.CodMeiosPagamentos,
                    valor = mvPedidosFormasPagamento.Valor,
                    NSUCartao = mvPedidosFormasPagamento.NSU,
                    Data = mvPedidosFormasPagamento.Data,
                    ParcelaCartao = mvPedidosFormasPagamento.ParcelaCartao,
                    TotalParcelasCartao = mvPedidosFormasPagamento.TotalParcelaCartao,
                    TipoCartao = mvPedidosFormasPagamento.TipoCartao
                };
                _db.TAB_PedidosFormasPagamento.Add(tabPedidosFormasPagamento);
                _db.Entry(tabPedidosFormasPagamento).State = System.Data.Entity.EntityState.Added;
                if (persistirEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException rdnEx)
            {
                throw new RegraDeNegocioException(rdnEx.Message, rdnEx);
            }
        }
    }
}
