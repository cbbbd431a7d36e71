/*
 * Builds one pending-order row from an incoming order, with its client data and product lines, and
 * saves it. The produtoTipo argument picks the product lines: print images, bound products, or,
 * for every other case, books with optional case lines. Each product line and the row itself take
 * a description from the shared Logs collection, found by a key built from the product code and
 * the line's ids, or an empty string when none matches. GravarCamposCheckListObjeto gets the
 * filled row before it is added to db and saved at once.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    public partial class Integracao
    {
        /// <summary>
        /// Runs in one pass with no return value; any exception from reading the order or from
        /// saving leaves nothing stored by this call.
        /// </summary>
        private void GravarPendencias(Jalritor.Integracoes.Auryn.Entidades.Pedido pedido, string produtoTipo)
        {
            TAB_AurynPendencias tabAurynPendencias = new TAB_AurynPendencias();
            tabAurynPendencias.NumeroPedido = ConversorHelper.Int((decimal)pedido.CodPedido);
            tabAurynPendencias.Data = pedido.DataCriacao;
            // The time text depends on the current culture's DateTime.ToString format: with a
            // "dd/MM/yyyy HH:mm:ss" layout, Remove(16) keeps "dd/MM/yyyy HH:mm" and the Substring
            // from index 11 leaves "HH:mm". Text shorter than 16 characters makes Remove throw.
            string _hora = pedido.DataCriacao.ToString().Remove(16);
            tabAurynPendencias.Hora = _hora.Substring(11, _hora.Length - 11);
            tabAurynPendencias.CodFuncionario = ConversorHelper.Int((decimal)pedido.CodFuncionario);
            tabAurynPendencias.TabelaDePreco = pedido.TabelaDePreco;
            tabAurynPendencias.IdUsuario = pedido.IdUsuario;
            tabAurynPendencias.ClienteAurynParceiro = false;
            tabAurynPendencias.CodAurynCliente = ConversorHelper.Int((decimal)pedido.CodAurynClientes);
            tabAurynPendencias.NomeCliente = pedido.cliente.Descricao;
            // CNPJ wins whenever it is not null, even if empty; CPF is used only when CNPJ is
            // null.
            tabAurynPendencias.CPFCNPJCliente = pedido.cliente.CNPJ != null ? pedido.cliente.CNPJ : pedido.cliente.CPF;
            tabAurynPendencias.CepCliente = pedido.cliente.Endereco.CEP;
            tabAurynPendencias.EnderecoCliente = pedido.cliente.Endereco.Rua;
            tabAurynPendencias.EnderecoComplementoCliente = pedido.cliente.Endereco.Complemento;
            tabAurynPendencias.EnderecoNumeroCliente = pedido.cliente.Endereco.Numero;
            tabAurynPendencias.BairroCliente = pedido.cliente.Endereco.Bairro;
            tabAurynPendencias.CidadeCliente = pedido.cliente.Endereco.Cidade;
            tabAurynPendencias.UFCliente = pedido.cliente.Endereco.Estado;
            tabAurynPendencias.TelefoneCliente = pedido.cliente.Telefone1;
            // The email is stored only when present and accepted by ValidaEmail; otherwise the
            // field keeps its default.
            if (pedido.cliente.Email != null && ValidacoesHelper.ValidaEmail(pedido.cliente.Email))
                tabAurynPendencias.EmailCliente = pedido.cliente.Email;

            tabAurynPendencias.ObservacaoCliente = pedido.Pagamento;
            // This total is kept for product and book orders but replaced in the print branch
            // below.
            tabAurynPendencias.ValorTotal = pedido.ValorTotal;

            // The comparisons are exact and case-sensitive. An "IMPRESSAO" order with no print
            // items, a "PRODUTO" order with no products, or any other type all fall to the book
            // branch.
            if (produtoTipo == "IMPRESSAO" && pedido.listaProdutoImpressao.Count > 0)
            {
                decimal _valorTotal = 0;
                foreach (Jalritor.Integracoes.Auryn.Entidades.ProdutoImpressao _produto in pedido.listaProdutoImpressao)
                {
                    // One pending line is written per image, so a print product with three images
                    // gives three lines.
                    foreach (Jalritor.Integracoes.Auryn.Entidades.Imagens imagem in _produto.imagens)
                    {
                        tabAurynPendencias.TAB_AurynPendenciasProdutos.Add(new TAB_AurynPendenciasProdutos
                        {
                            IdProduto = (int)CodigoIntegracaoProduto.ProdutoImpressao,
                            DescricaoProduto = string.Format("IMPRESSAO - {0} {1} {2}", imagem.tamanho.nome, imagem.tipoPapel.nome, imagem.subtipoPapel.nome),
                            IdTamanho = imagem.tamanho.id,
                            DescricaoTamanho = imagem.tamanho.nome,
                            Quantidade = imagem.quantidade,
                            Valor = imagem.valor,
                            CodIntegracaoTipoPapel = imagem.tipoPapel.id,
                            DescricaoTipoPapel = imagem.tipoPapel.nome,
                            CodIntegracaoSubtipoPapel = imagem.subtipoPapel.id,
                            DescricaoSubtipoPapel = imagem.subtipoPapel.nome,
                            LogSincronizacao = Logs.Where(x => x.TipoLog == TipoLog.Padrao && x.Chave.Equals(string.Format("{0}|{1}|{2}|{3}", (int)CodigoIntegracaoProduto.ProdutoImpressao, imagem.tamanho.id, imagem.tipoPapel.id, imagem.subtipoPapel.id))).Select(x => x.Descricao).FirstOrDefault() ?? string.Empty,
                            TemBorda = imagem.temBorda,
                        });

                        // Only each image's valor is summed, with no use of quantidade: images
                        // valued 10 and 15 give a total of 25.
                        _valorTotal += imagem.valor;
                    }
                }
                // Replaces the order's own total with the sum of image values.
                tabAurynPendencias.ValorTotal = _valorTotal;
            }
            else if (produtoTipo == "PRODUTO" && pedido.listaProduto.Count > 0)
            {
                foreach (Jalritor.Integracoes.Auryn.Entidades.Produto produto in pedido.listaProduto)
                {
                    tabAurynPendencias.TAB_AurynPendenciasProdutos.Add(new TAB_AurynPendenciasProdutos
                    {
                        IdProduto = (int)CodigoIntegracaoProduto.ProdutoEncadernado,
                        DescricaoProduto = "PRODUTO - " + produto.nomeModelo,
                        IdModelo = produto.idModelo,
                        DescricaoModelo = produto.nomeModelo,
                        IdTamanho = produto.tamanho.id,
                        DescricaoTamanho = produto.tamanho.nome,
                        IdCapa = 0,
                        DescricaoCapa = string.Empty,
                        IdEstojo = 0,
                        DescricaoEstojo = string.Empty,
                        Quantidade = produto.quantidade,
                        Valor = ConversorHelper.Decimal(produto.valorTotal.Replace(".", ",")),
                        LogSincronizacao = Logs.Where(x => x.TipoLog == TipoLog.Padrao && x.Chave.Equals(string.Format("{0}|{1}", (int)CodigoIntegracaoProduto.ProdutoEncadernado, produto.tamanho.id))).Select(x => x.Descricao).FirstOrDefault() ?? string.Empty,
                    });
                }
            }
            else
            {
                foreach (Jalritor.Integracoes.Auryn.Entidades.ProdutoLivro produto in pedido.listaProdutoLivro)
                {
                    tabAurynPendencias.TAB_AurynPendenciasProdutos.Add(new TAB_AurynPendenciasProdutos
                    {
                        IdProduto = (int)CodigoIntegracaoProduto.Livro,
                        DescricaoProduto = "LIVRO - " + produto.nomeModelo,
                        IdModelo = produto.idModelo,
                        DescricaoModelo = produto.nomeModelo,
                        IdTamanho = produto.tamanho.id,
                        DescricaoTamanho = produto.tamanho.nome,
                        IdCapa = produto.capa.idCapa,
                        DescricaoCapa = produto.capa.nome,
                        Valor = ConversorHelper.Decimal(produto.capa.valor?.Replace(".", ",")),
                        Quantidade = produto.quantidade,
                        LogSincronizacao = Logs.Where(x => x.TipoLog == TipoLog.Padrao && x.Chave.Equals(string.Format("{0}|{1}|{2}", (int)CodigoIntegracaoProduto.Livro, produto.tamanho.id, produto.capa.idCapa))).Select(x => x.Descricao).FirstOrDefault() ?? string.Empty,
                    });

                    // A case line is added after its book only when the case id is positive, and
                    // it reuses the book's quantity and model.
                    if (produto.estojo.idEstojo > 0)
                    {
                        tabAurynPendencias.TAB_AurynPendenciasProdutos.Add(new TAB_AurynPendenciasProdutos
                        {
                            IdProduto = (int)CodigoIntegracaoProduto.Estojo,
                            DescricaoProduto = "ESTOJO - " + produto.estojo.nome,
                            IdModelo = produto.idModelo,
                            DescricaoModelo = produto.nomeModelo,
                            IdTamanho = produto.tamanho.id,
                            DescricaoTamanho = produto.tamanho.nome,
                            IdCapa = 0,
                            DescricaoCapa = string.Empty,
                            IdEstojo = produto.estojo.idEstojo,
                            DescricaoEstojo = produto.estojo.nome,
                            Quantidade = produto.quantidade,
                            Valor = ConversorHelper.Decimal(produto.estojo.valor.Replace(".", ",")),
                            LogSincronizacao = Logs.Where(x => x.TipoLog == TipoLog.Padrao && x.Chave.Equals(string.Format("{0}|{1}", (int)CodigoIntegracaoProduto.Estojo, produto.tamanho.id))).Select(x => x.Descricao).FirstOrDefault() ?? string.Empty,
                        });
                    }
                }
            }

            // Called after all product lines are attached, so it receives the complete row.
            GravarCamposCheckListObjeto(pedido, 0, null, tabAurynPendencias, 0);

            // The row's own log is the first Cliente or CampoNovoJSON entry, not the Padrao
            // entries used by the lines.
            tabAurynPendencias.LogSincronizacao = Logs.Where(x => x.TipoLog == TipoLog.Cliente || x.TipoLog == TipoLog.CampoNovoJSON).Select(x => x.Descricao).FirstOrDefault() ?? string.Empty;

            // The product lines were added to the row's own collection, so they go to db with it
            // in this single SaveChanges call.
            db.TAB_AurynPendencias.Add(tabAurynPendencias);
            db.SaveChanges();
        }
    }
}
