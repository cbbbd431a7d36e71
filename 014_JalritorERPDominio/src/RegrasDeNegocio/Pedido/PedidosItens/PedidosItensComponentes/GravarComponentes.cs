/*
 * Inserts or updates order-item component rows from MV_ProdutosComponentes view models. A Cod
 * above zero selects update mode on the existing row found by key, while zero or below builds a
 * new row. The fields are copied, the entity validates itself for the chosen mode, and the row is
 * then marked Modified or added to the context. The list overload reuses the single overload with
 * saving deferred and calls SaveChanges once at the end when asked.
 */
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes
{
    class GravarComponentes
    {
        private DataBaseEntities _db;

        public GravarComponentes(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        public TAB_PedidosItensComponentes Gravar(MV_ProdutosComponentes produtosComponentes, bool persisteEntidade = true)
        {
            try
            {
                var tabPedidosItensComponentes = new TAB_PedidosItensComponentes();
                var tipoValidacao = TipoDeValidacao.Novo;

                // Example: Cod 15 loads row 15 and validates as Alterar; Cod 0 keeps the new
                // instance and validates as Novo. If row 15 is not found, a business-rule
                // exception stops the method before any field is copied.
                if (produtosComponentes.Cod > 0)
                {
                    tabPedidosItensComponentes = _db.TAB_PedidosItensComponentes.Find(produtosComponentes.Cod);
                    if (tabPedidosItensComponentes == null)
                        throw new RegraDeNegocioException("Cadastro do componente não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = TipoDeValidacao.Alterar;
                }
                // Assigning the navigation property lets a parent item that is still unsaved in
                // the same context be linked by the same SaveChanges; the plain CodItens key is
                // used only when no parent entity is given.
                if (produtosComponentes.TAB_PedidosItens != null) tabPedidosItensComponentes.TAB_PedidosItens = produtosComponentes.TAB_PedidosItens;
                else tabPedidosItensComponentes.CodPedidosItens = produtosComponentes.CodItens;
                tabPedidosItensComponentes.CodProdutos = produtosComponentes.CodProdutos;
                tabPedidosItensComponentes.Quantidade = produtosComponentes.Quantidade;
                tabPedidosItensComponentes.Lote = produtosComponentes.LoteGrade;
                tabPedidosItensComponentes.Imprimir = produtosComponentes.Imprimir;

                tabPedidosItensComponentes.Validar(tipoValidacao, _db);

                if (tipoValidacao == TipoDeValidacao.Alterar)
                    _db.Entry(tabPedidosItensComponentes).State = EntityState.Modified;
                else
                    _db.TAB_PedidosItensComponentes.Add(tabPedidosItensComponentes);

                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }

                return tabPedidosItensComponentes;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        public void Gravar(List<MV_ProdutosComponentes> produtosComponentes, bool persisteEntidade = true)
        {
            try
            {
                foreach (var produtosComponente in produtosComponentes)
                {
                    Gravar(produtosComponente, false);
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
