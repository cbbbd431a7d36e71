/*
 * Saves product components by sending each one to the order-item or service-order module named by
 * its own Origem. Every module works on one shared context. The list overload lets the modules
 * stage their changes without saving, then commits them with one SaveChanges. A list may therefore
 * mix both origins and still be saved together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes
{
    public class GravarProdutosComponentes
    {
        private DataBaseEntities _db { get; set; }

        public GravarProdutosComponentes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Dispatch uses the Origem of the row itself; a row whose origin is outside the enum is
        /// skipped without error.
        /// </summary>
        public void Gravar(MV_ProdutosComponentes mvProdutosComponentes, bool persisteEntidade = true)
        {
            switch (mvProdutosComponentes.Origem)
            {
                case Enumerados.Origem.PedidosItens:
                    new Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.GravarComponentes(_db).Gravar(mvProdutosComponentes, persisteEntidade);
                    break;
                case Enumerados.Origem.OrdensServicosProdutos:
                    new Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos.Produtos.Componentes.GravarComponentes(_db).Gravar(mvProdutosComponentes, persisteEntidade);
                    break;
                default:
                    break;
            }
        }

        public void Gravar(List<MV_ProdutosComponentes> produtosComponentes, bool persisteEntidade = true)
        {
            try
            {
                foreach (MV_ProdutosComponentes mvProdutosComponentes in produtosComponentes)
                {
                    // Passing false keeps every row pending, so a list of five rows reaches the
                    // database in one SaveChanges below.
                    Gravar(mvProdutosComponentes, false);
                }

                // With false, the caller owns the commit and the staged rows wait in the shared
                // context.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException exception)
            {
                // Only business errors are rewrapped, with the same message and the original as
                // the inner exception.
                throw new RegraDeNegocioException(exception.Message, exception);
            }
        }

    }
}
