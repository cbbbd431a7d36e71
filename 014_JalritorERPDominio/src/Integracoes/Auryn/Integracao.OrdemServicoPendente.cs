/*
 * Turns one pending Auryn order, identified by its registration code, into a service order. It
 * first loads the order header and its client, then builds three item lists (book or case items,
 * bound products and print images) from the pending product rows matched against the Auryn product
 * catalog. It checks whether the client is blocked, then validates only one item family, with
 * print taking precedence over books and books over bound products. The order is recorded and its
 * pending rows deleted only if nothing was added to Logs by then; otherwise GerarExceptionLog
 * receives the order instead.
 */
using System.Linq;
using Jalritor.Integracoes.Auryn.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    public partial class Integracao
    {
        public void GerarOrdemServicoPendente(int codRegistroPedido)
        {
            try
            {
                // Runs before any query is built, with null as its argument.
                CarregaVariaveis(null);
                // The inner join means a pending row whose client is missing from
                // TAB_AurynClientes also yields null, so both cases end in the same exception
                // below. A null IdUsuario becomes 0, and the client observation is carried as
                // Pagamento.
                var pedido = (from pend in db.TAB_AurynPendencias
                              join cliAuryn in db.TAB_AurynClientes on pend.CodAurynCliente equals cliAuryn.CodAurynCliente
                              where pend.Cod == codRegistroPedido
                              select new Pedido
                              {
                                  CodPedido = pend.NumeroPedido,
                                  DataCriacao = pend.Data,
                                  ValorTotal = pend.ValorTotal,
                                  CodAurynClientes = cliAuryn.CodClientes,
                                  CodFuncionario = pend.CodFuncionario,
                                  TabelaDePreco = pend.TabelaDePreco,
                                  IdUsuario = pend.IdUsuario ?? 0,
                                  Pagamento = pend.ObservacaoCliente
                              }).FirstOrDefault();
                if (pedido == null)
                    throw new RegraDeNegocioException("Pendência ou cliente não foi encontrado, não foi possível realizar a integração.");
                // Only the print branch below sets this; book and bound product orders reach
                // GravarOrdemServico with the initial value.
                string tipoProduto = "";

                #region Produtos

                // Left join on product, model and size, plus cover and case with nulls treated as
                // 0, so a pending row with no cover matches a catalog row whose cover is null or
                // 0. Unmatched pending rows are kept with CodProdutos 0, and the book loop rejects
                // them.
                pedido.listaProdutoLivro = (from pendProd in db.TAB_AurynPendenciasProdutos
                                            from aurynProd in db.TAB_AurynProdutos.Where(x =>
                                                    pendProd.IdProduto == x.CodigoIntegracaoProduto
                                                    && pendProd.IdModelo == x.CodigoIntegracaoModelo
                                                    && pendProd.IdTamanho == x.CodigoIntegracaoTamanho
                                                    && (pendProd.IdCapa ?? 0) == (x.CodigoIntegracaoCapa ?? 0)
                                                    && (pendProd.IdEstojo ?? 0) == (x.CodigoIntegracaoEstojo ?? 0))
                                                .DefaultIfEmpty()
                                            where pendProd.CodAurynPendencias == codRegistroPedido && (pendProd.IdProduto == (int)CodigoIntegracaoProduto.Livro || pendProd.IdProduto == (int)CodigoIntegracaoProduto.Estojo)
                                            select new ProdutoLivro
                                            {
                                                // Prices become strings with the dot swapped for a
                                                // comma, so a value rendered as 12.50 is sent as
                                                // 12,50. The tamanho, capa and estojo subqueries
                                                // re-read the same catalog row by Cod, so each
                                                // describes the matched product itself.
                                                CodProdutos = aurynProd.CodProdutos ?? 0,
                                                quantidade = pendProd.Quantidade,
                                                idModelo = aurynProd.CodigoIntegracaoModelo ?? 0,
                                                valorTotal = aurynProd.Valor.ToString().Replace(".", ","),
                                                tamanho = db.TAB_AurynProdutos.Where(prodT => prodT.Cod == aurynProd.Cod)
                                                    .Select(prodT => new Tamanho
                                                    {
                                                        id = prodT.CodigoIntegracaoTamanho ?? 0,
                                                        nome = prodT.DescricaoTamanho
                                                    }).FirstOrDefault(),
                                                capa = db.TAB_AurynProdutos.Where(prodC => prodC.Cod == aurynProd.Cod)
                                                    .Select(prodC => new Capa
                                                    {
                                                        idCapa = prodC.CodigoIntegracaoCapa ?? 0,
                                                        nome = prodC.DescricaoCapa,
                                                        valor = prodC.Valor.ToString().Replace(".", ",")
                                                    }).FirstOrDefault(),
                                                estojo = db.TAB_AurynProdutos.Where(prodE => prodE.Cod == aurynProd.Cod)
                                                    .Select(prodE => new Estojo
                                                    {
                                                        idEstojo = prodE.CodigoIntegracaoEstojo ?? 0,
                                                        nome = prodE.DescricaoEstojo,
                                                        valor = prodE.Valor.ToString().Replace(".", ",")
                                                    }).FirstOrDefault()
                                            }).ToList();

                // Bound products match on product, model and size only, and the aurynProd != null
                // filter drops unmatched rows instead of keeping them with code 0. If every item
                // is dropped, the list is empty and the count check below can reject the order.
                pedido.listaProduto = (from pendProd in db.TAB_AurynPendenciasProdutos
                                       from aurynProd in db.TAB_AurynProdutos.Where(x =>
                                               pendProd.IdProduto == x.CodigoIntegracaoProduto
                                               && pendProd.IdModelo == x.CodigoIntegracaoModelo
                                               && pendProd.IdTamanho == x.CodigoIntegracaoTamanho)
                                           .DefaultIfEmpty()
                                       where pendProd.CodAurynPendencias == codRegistroPedido && pendProd.IdProduto == (int)CodigoIntegracaoProduto.ProdutoEncadernado && aurynProd != null
                                       select new Produto
                                       {
                                           CodProdutos = aurynProd.CodProdutos ?? 0,
                                           quantidade = pendProd.Quantidade,
                                           idModelo = aurynProd.CodigoIntegracaoModelo ?? 0,
                                           valorTotal = aurynProd.Valor.ToString().Replace(".", ","),
                                           tamanho = db.TAB_AurynProdutos.Where(prodT => prodT.Cod == aurynProd.Cod)
                                               .Select(prodT => new Tamanho
                                               {
                                                   id = prodT.CodigoIntegracaoTamanho ?? 0,
                                                   nome = prodT.DescricaoTamanho
                                               }).FirstOrDefault()
                                       }).ToList();

                // A single ProdutoImpressao groups every print image of the order.
                var produtoImpressao = new ProdutoImpressao();

                // Print items match on size, paper type and paper subtype, without model.
                // Unmatched rows are kept with CodProdutos 0 and valor 0m, and valor stays a
                // decimal here rather than a comma string.
                produtoImpressao.imagens = (from pendProd in db.TAB_AurynPendenciasProdutos
                                            from aurynProd in db.TAB_AurynProdutos.Where(x =>
                                                    pendProd.IdProduto == x.CodigoIntegracaoProduto
                                                    && x.CodigoIntegracaoTamanho == pendProd.IdTamanho
                                                    && x.CodIntegracaoTipoPapel == pendProd.CodIntegracaoTipoPapel
                                                    && x.CodIntegracaoSubtipoPapel == pendProd.CodIntegracaoSubtipoPapel)
                                                .DefaultIfEmpty()
                                            where pendProd.CodAurynPendencias == codRegistroPedido && pendProd.IdProduto == (int)CodigoIntegracaoProduto.ProdutoImpressao
                                            select new Imagens
                                            {
                                                CodProdutos = aurynProd.CodProdutos ?? 0,
                                                quantidade = pendProd.Quantidade,
                                                tamanho = db.TAB_AurynProdutos.Where(prodT => prodT.Cod == aurynProd.Cod)
                                                    .Select(prodT => new Tamanho
                                                    {
                                                        id = prodT.CodigoIntegracaoTamanho ?? 0,
                                                        nome = prodT.DescricaoTamanho
                                                    }).FirstOrDefault(),
                                                tipoPapel = db.TAB_AurynProdutos.Where(prodT => prodT.Cod == aurynProd.Cod)
                                                    .Select(prodT => new TipoPapel
                                                    {
                                                        id = prodT.CodIntegracaoTipoPapel ?? 0,
                                                        nome = prodT.DescricaoTamanho
                                                    }).FirstOrDefault(),
                                                subtipoPapel = db.TAB_AurynProdutos.Where(prodT => prodT.Cod == aurynProd.Cod)
                                                    .Select(prodT => new SubtipoPapel
                                                    {
                                                        id = prodT.CodIntegracaoSubtipoPapel ?? 0,
                                                        nome = prodT.DescricaoTamanho
                                                    }).FirstOrDefault(),
                                                valor = aurynProd.Valor ?? 0m
                                            }).ToList();

                // The group is added only when it has images, so an order without print items
                // leaves listaProdutoImpressao as it was.
                if (produtoImpressao.imagens.Count() > 0)
                    pedido.listaProdutoImpressao.Add(produtoImpressao);
                #endregion

                #region Cliente
                // The blocked check runs only for a positive client code. The shared CodCliente
                // field is set first because VerificaClienteBloqueado is called with no arguments.
                if (pedido.CodAurynClientes > 0)
                {
                    CodCliente = pedido.CodAurynClientes;
                    VerificaClienteBloqueado();
                }
                #endregion

                // An order with no items in any of the three lists is rejected with the same
                // message used for an unknown product.
                if (pedido.listaProdutoLivro.Count > 0 || pedido.listaProduto.Count > 0 || pedido.listaProdutoImpressao.Count > 0)
                {
                    // Print items take precedence: when any exist, book and bound product items
                    // are not verified here even if those lists are non-empty.
                    if (pedido.listaProdutoImpressao.Count > 0)
                    {
                        tipoProduto = "IMPRESSAO";
                        foreach (var produtos in pedido.listaProdutoImpressao)
                        {
                            // Each print group is checked against the order's price table.
                            VerificaProdutosAssociadosImpressao(produtos.imagens, pedido.TabelaDePreco);
                        }
                    }
                    else
                    {
                        if (pedido.listaProdutoLivro.Count > 0)
                        {

                            // Book and case items are verified one by one, and the first one
                            // without a catalog match aborts the whole order.
                            foreach (var produtos in pedido.listaProdutoLivro)
                            {
                                // A zero code comes from the left join above finding no catalog
                                // row for this pending item.
                                if (produtos.CodProdutos == 0)
                                    throw new RegraDeNegocioException("Produto não foi encontrado, não foi possível realizar a integração.");
                                // A case id of 0 marks a plain book and a positive one marks a
                                // case; the two checks exclude each other, and a negative id gets
                                // neither.
                                if (produtos.estojo.idEstojo == 0)
                                    VerificaProdutosAssociadosLivro(produtos);

                                if (produtos.estojo.idEstojo > 0)
                                    VerificaProdutosAssociadosEstojo(produtos);
                            }
                        }
                        else
                        {
                            // Bound products are verified only when the order has no print and no
                            // book items.
                            foreach (var produtos in pedido.listaProduto)
                            {
                                VerificaProdutosAssociadosProduto(produtos);
                            }
                        }
                    }
                }
                else
                    throw new RegraDeNegocioException("Produto não foi encontrado, não foi possível realizar a integração.");

                // Entries in Logs at this point send the order to GerarExceptionLog, and the
                // pending record is left in place.
                if (Logs.Count > 0)
                {
                    GerarExceptionLog(pedido);
                }
                else
                {
                    // The service order is recorded before the pending rows are deleted, so an
                    // exception while recording leaves the pending record for a later attempt.
                    GravarOrdemServico(pedido, codRegistroPedido, tipoProduto);
                    new ExcluirPendencias(db).Excluir(codRegistroPedido);
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Business rule exceptions are rethrown with the same message and the original as
                // inner exception. Other exception types are not caught and propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
