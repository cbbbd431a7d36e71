/*
 * Deletes product components through the order-item or service-order module chosen by Origem, and
 * every module uses the same context. The list overload removes each item without saving, then
 * saves once. The whole batch therefore goes to the database in a single SaveChanges.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes
{
    public class ExcluirProdutosComponentes
    {
        private DataBaseEntities _db { get; set; }

        public ExcluirProdutosComponentes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// An origin outside the enum does nothing; persisteEntidade is passed on unchanged to the
        /// chosen module.
        /// </summary>
        public void Excluir(Enumerados.Origem origem, int codItens, bool persisteEntidade = true)
        {
            switch (origem)
            {
                case Enumerados.Origem.PedidosItens:
                    new Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.ExcluirComponentes(_db).Excluir(codItens, persisteEntidade);
                    break;
                case Enumerados.Origem.OrdensServicosProdutos:
                    new Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos.Produtos.Componentes.ExcluirComponentes(_db).Excluir(codItens, persisteEntidade);
                    break;
                default:
                    break;
            }
        }

        public void Excluir(Enumerados.Origem origem, List<int> codigosItens, bool persisteEntidade = true)
        {
            try
            {
                foreach (int codItem in codigosItens)
                {
                    // Forcing false defers every save to the single call below, so three codes
                    // give one SaveChanges instead of three.
                    Excluir(origem, codItem, false);
                }

                // With false, the deletions stay pending in the shared context for the caller to
                // save.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException exception)
            {
                // Rewraps the business error with the same message and keeps the original as the
                // inner exception; other exception types pass through untouched.
                throw new RegraDeNegocioException(exception.Message, exception);
            }
        }
    }
}
