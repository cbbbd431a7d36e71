/*
 * Decides whether orders need payment-method records. It returns true when the general
 * configuration's UsarControleAgrotoxicos converts to true, or when at least one order status
 * allows generating finance from payment methods.
 */
using System;
using System.Data;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Entidades;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Pagamento.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Pagamento
{
    public class VerificarPedidosPagamento
    {
        private DataBaseEntities _db;

        public VerificarPedidosPagamento(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public bool VerificaPedidosPagamento()
        {
            // A status whose PermiteGerarFinanceiroFormasPagamento is null counts as not allowing
            // it.
            if (Evvavex.Util.ConversorHelper.Bool(_db.ConfGeral.UsarControleAgrotoxicos) || _db.TAB_PedidosStatus.Where(x => (x.PermiteGerarFinanceiroFormasPagamento ?? false) == true).Count() > 0)
                return true;
            else
                return false;
        }
    }
}
