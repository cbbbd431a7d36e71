/*
 * Flags the items of one expedition that belong to one sales order as integrated by setting
 * IntegradaFusion to true. Each item is validated for update before it is marked. The save is
 * optional, so the call can be part of a larger unit of work on a shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.ExpedicaoItens
{
    public class GravarExpedicaoItens
    {
        DataBaseEntities _db;
        public GravarExpedicaoItens(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Marca como integrados (flag IntegradaFusion) os itens de expedição do pedido e da expedição informados.
        /// </summary>
        /// <param name="codPedidos">Pedido de venda</param>
        /// <param name="codExpedicao">Código da expedição</param>
        public void AtualizaExpedicaoItensIntegracaoFusion(int codPedidos, int codExpedicao, bool persisteEntidade = true)
        {
            // Loads only the rows for this order/expedition pair; with no match the loop does
            // nothing.
            var expedicaoItens = _db.TAB_ExpedicaoItens.Where(expIt => expIt.CodPedidos == codPedidos && expIt.CodExpedicao == codExpedicao).ToList();
            if (expedicaoItens != null)
            {
                foreach (var expIt in expedicaoItens)
                {
                    expIt.IntegradaFusion = true;
                    expIt.Validar(TipoDeValidacao.TipoUpdate, _db);
                    // Marks only this property as modified on the tracked entity, so the update
                    // writes this column.
                    _db.Entry(expIt).Property(x => x.IntegradaFusion).IsModified = true;
                }

                // With false, the changes stay pending in the context until the caller saves it.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
        }
    }
}
