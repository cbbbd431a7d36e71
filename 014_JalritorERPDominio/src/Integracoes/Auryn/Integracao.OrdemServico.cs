/*UTF-8*/

using Evvavex.ClienteInfo;
using Evvavex.RegrasPromocoes;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Auryn.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Xml.Serialization;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    public partial class Integracao
    {

        /// <summary>
        /// Turns one Auryn order into an ERP service order with its product lines, or records it as
        /// pending when the customer or any product has no ERP mapping. It returns early if the
        /// order was already imported for this customer. Otherwise it reserves both service-order
        /// tables and builds the header from `aurynConf` and the order data. It then fills lines
        /// from exactly one source, chosen in this order: print images, books (cover and case), or
        /// bound products. Observations are assembled, checklist fields are written, and the shared
        /// `Logs` list decides between `GravarPendencias` and a validated insert. The `finally`
        /// block releases the tables on every exit.
        /// </summary>
        private void GravarOrdemServico(Jalritor.Integracoes.Auryn.Entidades.Pedido pedido, int codAurynPendencias = 0, string produtoTipo = "")
        {
            try
            {
                #region Vendas - Produto

                // The duplicate check uses the same "Auryn-<CodPedido>" text that is written into
                // `NumeroControle` below, scoped to the current customer. A repeated run for the
                // same order and customer stops here, and the `finally` block still runs on this
                // return.
                if (db.TAB_OrdensServicosNew.Where(x => x.NumeroControle.Equals("Auryn-" + pedido.CodPedido.ToString()) && x.CodClientes == CodCliente).Any())
                    return;


                #region TRAVA DE TABELA EM USO

                // Table names come from the entity type names, so the reservation follows any
                // rename of these classes.
                List<string> tabelasEmUso = new List<string> { typeof(TAB_OrdensServicosNew).Name,
                                                               typeof(TAB_OrdensServicosNewProdutos).Name};

                // The reservation is taken before the `GetNext` calls below compute new keys for
                // both tables. It is released through `Liberar` on every path out of the method.
                TabelasEmUso.Reservar(ref db, tabelasEmUso, tempoEspera: 300);

                #endregion TRAVA DE TABELA EM USO


                // Both repositories share the one `db` context, so key lookups and the final
                // `SaveChanges` work on the same context that holds the reservation.
                RepositorioEF<TAB_OrdensServicosNew> repOrdens = new RepositorioEF<TAB_OrdensServicosNew>() { Context = db };
                RepositorioEF<TAB_OrdensServicosNewProdutos> repOrdensProd = new RepositorioEF<TAB_OrdensServicosNewProdutos>() { Context = db };

                // Must run before the first `aurynConf` read just below, which supplies the
                // company for the customer-observation lookup.
                CarregaConfiguracao();

                RegrasDeNegocio.Clientes.ClientesOcorrencias regraClienteObs = new RegrasDeNegocio.Clientes.ClientesOcorrencias(db);
                // Stored customer notes of the ObservacoesOS kind for this company and customer.
                // They are appended to the header observations near the end.
                string observacoesCliente = regraClienteObs.RetornaOcorrencias(aurynConf.CodEmpresas, CodCliente, Repositorio.ModelERP.TipoOcorrencia.ObservacoesOS);

                TAB_OrdensServicosNew ordem = new TAB_OrdensServicosNew();
                // The header key comes from `GetNext` over `Cod`. Each product line later stores
                // this value in `CodOrdensServicosNew`.
                ordem.Cod = repOrdens.GetNext(x => x.Cod);
                ordem.NumeroControle = string.Format("Auryn-{0}", pedido.CodPedido.ToString());
                // Only the exact text "IMPRESSAO" selects the photo company, type and status from
                // the configuration. Any other value, including the default empty string, takes
                // the regular company and type with status 1.
                if (produtoTipo != "IMPRESSAO")
                {
                    ordem.CodEmpresas = aurynConf.CodEmpresas;
                    ordem.CodOrdensServicosNewTipos = aurynConf.CodOrdensServicosNewTipos;
                    ordem.CodOrdensServicosNewStatus = 1; //Em orçamento
                }
                else
                {
                    // Empresa, Tipo e Status configurado para pedidos com produtos do tipo impressao
                    ordem.CodEmpresas = aurynConf.CodEmpresasFotos;
                    ordem.CodOrdensServicosNewTipos = aurynConf.CodOrdensServicosNewTiposFotos;
                    ordem.CodOrdensServicosNewStatus = aurynConf.CodOrdensServicosNewStatusFotos;
                }
                ordem.CodClientes = CodCliente;
                // A missing customer does not stop the build. The log entry added here later sends
                // the whole order to `GravarPendencias` instead of the database.
                if (ordem.CodClientes <= 0)
                {
                    Logs.Add(new Log()
                    {
                        Chave = string.Format("{0}", pedido.CodAurynClientes),
                        Descricao = string.Format("Cliente {0} - {1} não está associado com o produto do ERP. ", pedido.CodAurynClientes, pedido.DescricaoAurynCliente),
                        TipoLog = TipoLog.Cliente
                    });
                };
                ordem.CodClientesVeiculos = 0; //Não Informado        
                ordem.Situacao = "N";
                ordem.KmHs = 0;
                ordem.HorasRotor = 0;
                ordem.CodFuncionarios = Evvavex.Util.ConversorHelper.Int(pedido.CodFuncionario);
                ordem.CodFuncionariosAuxiliar = 0;
                ordem.EnderecoMapa = string.Empty;
                ordem.LatitudeLongitude = string.Empty;
                ordem.DataAbertura = pedido.DataCriacao;
                ordem.Problema = string.Empty;
                ordem.ResolucaoProblema = string.Empty;
                ordem.ObservacoesAdicionais = string.Empty;
                ordem.MensagemNF = string.Empty;
                // Takes the first 16 characters of the culture-formatted creation date, then
                // everything from index 11. For a "dd/MM/yyyy HH:mm:ss" layout this leaves
                // "HH:mm". If the formatted text is shorter than 16 characters, `Remove` throws
                // `ArgumentOutOfRangeException`.
                var dataHora = pedido.DataCriacao.ToString().Remove(16);
                ordem.HoraInicial = dataHora.Substring(11);
                ordem.HoraFinal = string.Empty;
                ordem.ValorDesconto = 0;
                ordem.ValorFrete = 0;
                ordem.DataUltimaAlteracaoStatus = DateTime.Now;
                #region Configurações CheckList Objetos

                // With no checklist-object configuration row the object code falls back to 0.
                RegrasDeNegocio.IntegracaoAuryn.ConfiguracoesCheckListObjetos.Entidades.MV_AurynConfiguracoesCheckListObjetos configuracoes =
                                    new RegrasDeNegocio.IntegracaoAuryn.ConfiguracoesCheckListObjetos.ConsultarConfiguracoesCheckListObjetos(db).RetornaConfiguracoesCheckListObjetos();

                if (configuracoes != null)
                    ordem.CodObjetos = configuracoes.CodObjeto;
                else
                    ordem.CodObjetos = 0;

                #endregion Configurações CheckList Objetos
                ordem.FormasPagamento = 0;
                ordem.CodBancos = 0; //Sem Conta                                                
                ordem.CodCondicoes = 0;
                ordem.IntervaloDias = string.Empty;
                ordem.CodNaturezaOperacao = 0;
                // The expected date is always one day after the moment of import, whatever the
                // order date is.
                ordem.DataPrevisao = DateTime.Now.AddDays(1);
                ordem.CodigoIntegracaoAuryn = pedido.CodPedido;

                // Read once, this is the key for the first product line. Every newly added line
                // takes the current value and then increments it, so lines of one order get
                // consecutive keys. Merged lines do not consume a key.
                int codCapaEstojo = repOrdensProd.GetNext(x => x.Cod);

                var preco = new Preco(db);

                string observacoes = string.Empty;

                // Only one branch runs. A non-empty print list wins over books, and books win over
                // the generic list, so mixed orders keep only the first non-empty kind.
                if (pedido.listaProdutoImpressao.Count > 0)
                {
                    int codProdutosTipos = db.TAB_AurynTabelasPrecos
                                        .Where(conf => conf.TabelaPrecoAuryn == pedido.TabelaDePreco)
                                        .Select(conf => conf.CodProdutosPrecosTipos).FirstOrDefault();

                    #region IF (pedido.categoria)
                    foreach (ProdutoImpressao produto in pedido.listaProdutoImpressao)
                    {
                        // Every image becomes its own line, even when two images map to the same
                        // ERP product. This differs from the other branches, which merge by
                        // product code.
                        foreach (Imagens imagem in produto.imagens)
                        {
                            int codProdutos;
                            // A `CodProdutos` of 0 on the image means "look it up". The mapping is
                            // matched on size, paper type and paper subtype, and `?? 0` covers
                            // both a missing row and a null code.
                            if (imagem.CodProdutos == 0)
                            {
                                codProdutos = db.TAB_AurynProdutos
                                    .Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.ProdutoImpressao &&
                                        x.CodigoIntegracaoTamanho == imagem.tamanho.id &&
                                        x.CodIntegracaoTipoPapel == imagem.tipoPapel.id &&
                                        x.CodIntegracaoSubtipoPapel == imagem.subtipoPapel.id)
                                    .Select(x => x.CodProdutos)
                                    .FirstOrDefault() ?? 0;
                            }
                            else
                            {
                                codProdutos = imagem.CodProdutos;
                            }
                            // `temBorda` has three states. true gives "Com Borda", false gives
                            // "Sem Borda", and null gives an empty text.
                            var borda = (imagem.temBorda == true) ? "Com Borda" : (imagem.temBorda == false) ? "Sem Borda" : "";
                            TAB_OrdensServicosNewProdutos ordemProduto = new TAB_OrdensServicosNewProdutos();
                            ordemProduto.Cod = codCapaEstojo;
                            ordemProduto.CodProdutos = codProdutos;
                            // An unmapped image is still added as a line with code 0. The log
                            // entry keeps the order from being saved.
                            if (ordemProduto.CodProdutos <= 0)
                            {
                                Logs.Add(new Log()
                                {
                                    Chave = string.Format("{0}|{1}|{2}|{3}", (int)CodigoIntegracaoProduto.ProdutoImpressao, imagem.tamanho.id, imagem.tipoPapel.id, imagem.subtipoPapel.id),
                                    Descricao = string.Format("Produto {0} {1} {2} {3} não está associado com o produto do ERP.", "IMPRESSAO", imagem.tamanho.nome, imagem.tipoPapel.nome, imagem.subtipoPapel.nome),
                                    TipoLog = TipoLog.Produto
                                });
                            }
                            ordemProduto.Quantidade = Evvavex.Util.ConversorHelper.Decimal(imagem.quantidade);
                            ordemProduto.CodProdutosPrecosTipos = aurynConf.CodProdutosPrecosTipos;
                            ordemProduto.ValorUnidade = Evvavex.Util.ConversorHelper.Decimal(imagem.valor);
                            // Example: quantity 4 at 2.50 gives a total of 10.00.
                            ordemProduto.ValorTotal = ordemProduto.ValorUnidade * ordemProduto.Quantidade;
                            ordemProduto.CodOrdensServicosNew = ordem.Cod;                    
                            ordemProduto.CodFuncionarios = 0;
                            ordemProduto.DataUltimaAlteracao = DateTime.Now;
                            ordemProduto.PercentualDesconto = 0;
                            ordemProduto.ValorOrcado = 0;
                            ordemProduto.ValorCusto = 0;
                            ordemProduto.CodOrdensServicosNewStatus = 0; //Em Aberto
                            ordemProduto.Complemento = string.Empty;
                            ordemProduto.PrecoMinimoLiberado = false;
                            ordemProduto.ObservacoesNF = string.Empty;
                            // When `temBorda` is null, the note starts with " - " followed by the
                            // product observations.
                            ordemProduto.ObservacaoItens = borda + " - " + produto.observacoes;

                            ordem.TAB_OrdensServicosNewProdutos.Add(ordemProduto);
                            codCapaEstojo = codCapaEstojo + 1;
                        }
                    }
                    #endregion
                }
                else if (pedido.listaProdutoLivro.Count > 0)
                {
                    foreach (ProdutoLivro produto in pedido.listaProdutoLivro)
                    {
                        // Holds the ERP products one book expands into: up to two entries (cover
                        // and case) when looked up, or one when the code is already given.
                        List<MV_ProdutosCapaEstojo> lista = new List<MV_ProdutosCapaEstojo>();
                        // With no preset code, the cover is looked up as a Livro mapping by model,
                        // size and cover. The case is looked up as an Estojo mapping by model,
                        // size and case.
                        if (produto.CodProdutos == 0)
                        {
                            #region
                            lista.Add(new MV_ProdutosCapaEstojo()
                            {
                                CodProdutos = db.TAB_AurynProdutos
                                        .Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Livro && x.CodigoIntegracaoModelo == produto.idModelo && x.CodigoIntegracaoTamanho == produto.tamanho.id && x.CodigoIntegracaoCapa == produto.capa.idCapa)
                                        .Select(x => x.CodProdutos)
                                        .FirstOrDefault() ?? 0,
                                CodigoIntegracaoProduto = (int)CodigoIntegracaoProduto.Livro
                            });
                            lista.Add(new MV_ProdutosCapaEstojo()
                            {
                                CodProdutos = db.TAB_AurynProdutos
                                    .Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Estojo && x.CodigoIntegracaoModelo == produto.idModelo && x.CodigoIntegracaoTamanho == produto.tamanho.id && x.CodigoIntegracaoEstojo == produto.estojo.idEstojo)
                                    .Select(x => x.CodProdutos)
                                    .FirstOrDefault() ?? 0,
                                CodigoIntegracaoProduto = (int)CodigoIntegracaoProduto.Estojo
                            });
                            #endregion
                        }
                        else
                        {
                            // A preset code becomes a single entry. It is typed as Estojo when the
                            // book has a case (`idEstojo` above 0), otherwise as Livro, which
                            // picks the price source used below.
                            lista.Add(new MV_ProdutosCapaEstojo { CodProdutos = produto.CodProdutos, CodigoIntegracaoProduto = produto.estojo.idEstojo > 0 ? (int)CodigoIntegracaoProduto.Estojo : (int)CodigoIntegracaoProduto.Livro });
                        }
                        foreach (MV_ProdutosCapaEstojo prod in lista)
                        {
                            // A book part with no mapping comes back as 0 and is dropped here, so
                            // the check below it only sees negative codes. The cover, or a case the
                            // book has (idEstojo above 0), is logged too, so the order goes to
                            // pending; a book without a case just has no case line.
                            if (prod.CodProdutos == 0)
                            {
                                if (prod.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Livro || produto.estojo.idEstojo > 0)
                                    Logs.Add(new Log()
                                    {
                                        Chave = string.Format("{0}|{1}|{2}|{3}", produto.idModelo, produto.tamanho.id, produto.capa.idCapa, produto.estojo.idEstojo),
                                        Descricao = string.Format("Produto {0} {1} {2} {3} não está associado com o produto do ERP.", produto.nomeModelo, produto.tamanho.nome, produto.capa.nome, produto.estojo.nome),
                                        TipoLog = TipoLog.Produto
                                    });
                                continue;
                            }

                            // Lines are merged by ERP product code, so two books sharing a cover
                            // or case product add to one line instead of creating a second one.
                            TAB_OrdensServicosNewProdutos ordemProduto = ordem.TAB_OrdensServicosNewProdutos.Where(x => x.CodProdutos == prod.CodProdutos).FirstOrDefault();
                            if (ordemProduto == null)
                            {
                                ordemProduto = new TAB_OrdensServicosNewProdutos();
                                ordemProduto.Cod = codCapaEstojo;
                                ordemProduto.CodProdutos = prod.CodProdutos;
                                // Because zero codes were skipped above, only a negative code can
                                // reach this log.
                                if (ordemProduto.CodProdutos <= 0)
                                {
                                    Logs.Add(new Log()
                                    {
                                        Chave = string.Format("{0}|{1}|{2}|{3}", produto.idModelo, produto.tamanho.id, produto.capa.idCapa, produto.estojo.idEstojo),
                                        Descricao = string.Format("Produto {0} {1} {2} {3} não está associado com o produto do ERP.", produto.nomeModelo, produto.tamanho.nome, produto.capa.nome, produto.estojo.nome),
                                        TipoLog = TipoLog.Produto
                                    });
                                }

                                ordemProduto.Quantidade = Evvavex.Util.ConversorHelper.Decimal(produto.quantidade);
                                ordemProduto.CodProdutosPrecosTipos = aurynConf.CodProdutosPrecosTipos;
                                // Cover entries are priced from `capa.valorProdutoERP` and case
                                // entries from `estojo.valorProdutoERP`. The same rule is repeated
                                // in the merge branch.
                                ordemProduto.ValorUnidade = Evvavex.Util.ConversorHelper.Decimal(prod.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Livro ? produto.capa.valorProdutoERP : produto.estojo.valorProdutoERP);
                                ordemProduto.ValorTotal = ordemProduto.ValorUnidade * ordemProduto.Quantidade;
                                ordemProduto.CodOrdensServicosNew = ordem.Cod;
                                ordemProduto.CodFuncionarios = 0;
                                ordemProduto.DataUltimaAlteracao = DateTime.Now;
                                ordemProduto.PercentualDesconto = 0;
                                ordemProduto.ValorOrcado = 0;
                                ordemProduto.ValorCusto = 0;
                                ordemProduto.CodOrdensServicosNewStatus = 0; //Em Aberto
                                ordemProduto.Complemento = string.Empty;
                                ordemProduto.PrecoMinimoLiberado = false;
                                ordemProduto.ObservacoesNF = produto.observacoes;

                                ordem.TAB_OrdensServicosNewProdutos.Add(ordemProduto);
                                codCapaEstojo = codCapaEstojo + 1;
                            }
                            else
                            {
                                // A merge keeps the first line's unit price and adds this book's
                                // quantity times its own part price. Example: a line at quantity
                                // 2, total 60, plus one book at 30 becomes quantity 3, total 90.
                                ordemProduto.Quantidade += Evvavex.Util.ConversorHelper.Int(produto.quantidade);
                                ordemProduto.ValorTotal += Evvavex.Util.ConversorHelper.Int(produto.quantidade) * (prod.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.Livro ? produto.capa.valorProdutoERP : produto.estojo.valorProdutoERP);
                            }
                        }
                    }
                }
                else
                {
                    #region IF (produtoTipoCategoria)

                    // Generic products map through the ProdutoEncadernado mapping by model and
                    // size only, unless the product already carries an ERP code.
                    foreach (Jalritor.Integracoes.Auryn.Entidades.Produto produto in pedido.listaProduto)
                    {
                        int codProdutos;
                        if (produto.CodProdutos == 0)
                        {
                            codProdutos = db.TAB_AurynProdutos
                                .Where(x => x.CodigoIntegracaoProduto == (int)CodigoIntegracaoProduto.ProdutoEncadernado &&
                                x.CodigoIntegracaoModelo == produto.idModelo &&
                                x.CodigoIntegracaoTamanho == produto.tamanho.id)
                                .Select(x => x.CodProdutos)
                                .FirstOrDefault() ?? 0;
                        }
                        else
                        {
                            codProdutos = produto.CodProdutos;
                        }
                        // As with books, lines are merged by ERP product code. Unmapped products
                        // all share code 0 and therefore collapse into one line.
                        TAB_OrdensServicosNewProdutos ordemProduto = ordem.TAB_OrdensServicosNewProdutos.Where(x => x.CodProdutos == codProdutos).FirstOrDefault();
                        if (ordemProduto == null)
                        {
                            ordemProduto = new TAB_OrdensServicosNewProdutos();
                            ordemProduto.Cod = codCapaEstojo;
                            ordemProduto.CodProdutos = codProdutos;

                            if (ordemProduto.CodProdutos <= 0)
                            {
                                Logs.Add(new Log()
                                {
                                    Chave = string.Format("{0}|{1}", produto.idModelo, produto.tamanho.id),
                                    Descricao = string.Format("Produto {0} {1} não está associado com o produto do ERP.", produto.nomeModelo, produto.tamanho.nome),
                                    TipoLog = TipoLog.Produto
                                });
                            }

                            ordemProduto.Quantidade = Evvavex.Util.ConversorHelper.Decimal(produto.quantidade);
                            ordemProduto.CodProdutosPrecosTipos = aurynConf.CodProdutosPrecosTipos;
                            // The item's `valorTotal` is used as the unit value and multiplied by
                            // the quantity. Example: `valorTotal` 15 with quantity 2 gives a line
                            // total of 30.
                            ordemProduto.ValorUnidade = Evvavex.Util.ConversorHelper.Decimal(produto.valorTotal);
                            ordemProduto.ValorTotal = ordemProduto.ValorUnidade * ordemProduto.Quantidade;
                            ordemProduto.CodOrdensServicosNew = ordem.Cod;
                            ordemProduto.CodFuncionarios = 0;
                            ordemProduto.DataUltimaAlteracao = DateTime.Now;
                            ordemProduto.PercentualDesconto = 0;
                            ordemProduto.ValorOrcado = 0;
                            ordemProduto.ValorCusto = 0;
                            ordemProduto.CodOrdensServicosNewStatus = 0; //Em Aberto                                                                         
                            ordemProduto.Complemento = string.Empty;
                            ordemProduto.PrecoMinimoLiberado = false;
                            ordemProduto.ObservacoesNF = produto.observacoes;
                            // Each newly added line overwrites this, so the header gets the
                            // observations of the last new product. The print and book branches
                            // never set it, which leaves it empty there.
                            observacoes = produto.observacoes;
                            ordem.TAB_OrdensServicosNewProdutos.Add(ordemProduto);
                            codCapaEstojo = codCapaEstojo + 1;
                        }
                        else
                        {
                            ordemProduto.Quantidade += Evvavex.Util.ConversorHelper.Int(produto.quantidade);
                            // Merged quantities go through `ConversorHelper.Int`, while new lines
                            // use `ConversorHelper.Decimal`.
                            ordemProduto.ValorTotal += Evvavex.Util.ConversorHelper.Int(produto.quantidade) * Evvavex.Util.ConversorHelper.Decimal(produto.valorTotal);
                        }
                    }

                    #endregion IF (produtoTipoCategoria)
                }
                ordem.Observacoes = observacoes;
                // For print orders, the customer name is fetched from the Auryn service with the
                // configured login. This network call happens while the tables are still reserved.
                if (produtoTipo == "IMPRESSAO")
                {
                    Jalritor.Integracoes.Auryn.Auryn auryn = new Jalritor.Integracoes.Auryn.Auryn(aurynConf.LoginAuryn, aurynConf.SenhaAuryn);
                    var nomeCliente = auryn.RetornaCliente(pedido.IdUsuario).Descricao;
                    ordem.Observacoes = ordem.Observacoes + " Cliente: " + nomeCliente;
                }
                // A single space separates the two parts only when there is already text, so a
                // header with no observations gets the customer notes without a leading space.
                if (observacoesCliente != string.Empty)
                {
                    if (ordem.Observacoes != string.Empty)
                        ordem.Observacoes += " ";

                    ordem.Observacoes += observacoesCliente;
                }
                if (!string.IsNullOrWhiteSpace(pedido.Pagamento))
                {
                    // Appended with a leading space and a trailing line break, even when the
                    // observations were empty up to this point.
                    ordem.Observacoes += " Forma de Pagamento: " + pedido.Pagamento + Environment.NewLine;
                }

                // Receives the order key and the built header before the save-or-pending decision
                // below, together with the pending-record code passed in by the caller.
                GravarCamposCheckListObjeto(pedido, ordem.Cod, ordem, null, codAurynPendencias);

                    // `Logs` is instance state shared across the integration. Any entry in it,
                    // including the customer and product mapping entries added above, diverts the
                    // order to `GravarPendencias`, and nothing is added to the context.
                    if (Logs.Count > 0)
                    {
                        GravarPendencias(pedido, produtoTipo);
                        TabelasEmUso.Liberar(ref db); // Libera as tabelas
                    }
                    else
                    {
                        // Insert validation runs first. Adding the header also brings in the lines
                        // attached to its collection, so one `SaveChanges` writes the header and
                        // all its lines.
                        ordem.Validar(TipoDeValidacao.Insercao, db);
                        db.TAB_OrdensServicosNew.Add(ordem);
                        db.SaveChanges();
                        TabelasEmUso.Liberar(ref db); // Libera as tabelas
                    }
                    #endregion
                }
            
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are rewrapped, keeping the message and the inner
                // exception. Other exceptions pass through unchanged after the `finally` block.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            finally
            {
                // This runs on every exit, including the early duplicate return and any exception.
                // On a normal path the tables were already released above, so `Liberar` is called
                // twice.
                TabelasEmUso.Liberar(ref db); // Libera as tabelas
            }
        }
}
}
