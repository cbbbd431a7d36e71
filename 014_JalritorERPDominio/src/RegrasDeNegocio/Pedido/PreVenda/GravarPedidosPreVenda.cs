/*
 * Inserts or updates a row linking an order to a CodPreVenda value. A Cod above zero loads the
 * existing row and validates it as Alterar; otherwise a new row is validated as Novo. Both codes
 * are copied before validation, so the entity checks the incoming values rather than the stored
 * ones.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PreVenda.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PreVenda
{
    public class GravarPedidosPreVenda
    {
        private DataBaseEntities _db;

        public GravarPedidosPreVenda(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_PedidosPreVenda Gravar(MV_PedidosPreVenda mvPedidosPreVenda, bool persisteEntidade)
        {
            var tabPedidosPreVenda = new TAB_PedidosPreVenda();

            TipoDeValidacao validacao;
            if (mvPedidosPreVenda.Cod > 0)
            {
                validacao = TipoDeValidacao.Alterar;
                tabPedidosPreVenda = _db.TAB_PedidosPreVenda.Find(mvPedidosPreVenda.Cod);

                if (tabPedidosPreVenda == null) throw new RegraDeNegocioException("Relação pedido/pré-venda não encontrada para ser alterada.");
            }
            else
            {
                validacao = TipoDeValidacao.Novo;
                tabPedidosPreVenda = new TAB_PedidosPreVenda();
            }

            tabPedidosPreVenda.CodPedidos = mvPedidosPreVenda.CodPedidos;
            tabPedidosPreVenda.CodPreVenda = mvPedidosPreVenda.CodPreVenda;

            tabPedidosPreVenda.Validar(validacao, _db);

            // The same Cod test picks between marking the loaded row Modified and adding the new
            // one, so the returned entity is the instance the context tracks.
            if (mvPedidosPreVenda.Cod > 0) _db.Entry(tabPedidosPreVenda).State = EntityState.Modified;
            else _db.TAB_PedidosPreVenda.Add(tabPedidosPreVenda);

            if (persisteEntidade) _db.SaveChanges();

            return tabPedidosPreVenda;
        }
    }
}
