/*
 * Removes the rows linking one order to a set of CodPreVenda values, validating each for exclusion
 * before removal, and saves once at the end when asked.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PreVenda
{
    public class ExcluirPedidosPreVenda
    {
        private DataBaseEntities _db;

        public ExcluirPedidosPreVenda(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(List<int> codPreVendas, int codPedidos, bool persisteEntidade)
        {
            // The local list's Contains is translated into an IN filter; codes with no matching
            // row are skipped without error, and an empty list removes nothing.
            var pedidosPreVenda = _db.TAB_PedidosPreVenda.Where(pp => pp.CodPedidos == codPedidos && codPreVendas.Contains(pp.CodPreVenda)).ToList();
            pedidosPreVenda.ForEach(x => ExcluirRelacao(x, false));

            if (persisteEntidade) _db.SaveChanges();
        }

        private void ExcluirRelacao(TAB_PedidosPreVenda tabPedidosPreVenda, bool persisteEntidade)
        {
            if (tabPedidosPreVenda == null) throw new RegraDeNegocioException("Relação pedido/pré-venda não encontrada para ser excluída.");

            tabPedidosPreVenda.Validar(Util.TipoDeValidacao.Excluir, _db);

            _db.TAB_PedidosPreVenda.Remove(tabPedidosPreVenda);
            if (persisteEntidade) _db.SaveChanges();
        }
    }
}
