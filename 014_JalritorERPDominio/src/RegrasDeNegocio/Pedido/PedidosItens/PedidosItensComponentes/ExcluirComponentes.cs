/*
 * Removes order-item component rows through an Entity Framework context, either one row by key or
 * a list of keys, after each entity runs its own exclusion validation. The list overload calls the
 * single overload with saving turned off for every key, then saves once, so all removals of a list
 * reach the database in one SaveChanges call when persisteEntidade is true.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes
{
    class ExcluirComponentes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in makes these removals part of the caller's unit of work; without one
        /// the class opens its own context.
        /// </summary>
        public ExcluirComponentes(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int codPedidosItensComponentes, bool persisteEntidade = true)
        {
            TAB_PedidosItensComponentes tabPedidosItensComponentes = _db.TAB_PedidosItensComponentes.Find(codPedidosItensComponentes);
            if (tabPedidosItensComponentes == null) throw new RegraDeNegocioException("Componente não foi encontrado para realizar a exclusão.");

            tabPedidosItensComponentes.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_PedidosItensComponentes.Remove(tabPedidosItensComponentes);

            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }
        public void Excluir(List<int> codPedidosItensComponentes, bool persisteEntidade = true)
        {
            try
            {
                foreach (int cod in codPedidosItensComponentes)
                {
                    Excluir(cod, false);
                }

                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
