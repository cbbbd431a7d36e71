/*
 * Pulls one order from an e-commerce integration, cleans it up, matches it to an ERP customer or
 * creates one, and saves it as an order or a pre-sale depending on the store record. Integrar
 * drives the flow: it builds the filters, fetches the order, loads the store record, then runs
 * Validar, AjustaEndereco and RetornaCliente in that order. Validar and RetornaCliente both branch
 * on _tipoECommerce, which Integrar sets from the store record before calling them. The shared
 * context _db is passed to every helper class, so all their changes go through one context. Two
 * static helpers stage product availability timestamps and merge variant order lines into one line
 * per product.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ECommerces;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce
{
    public class IntegrarPedidos
    {
        /// <summary>
        /// Set by Integrar from the store record and read by Validar and RetornaCliente; if those
        /// run before Integrar sets it, they see the enum's default value.
        /// </summary>
        public TipoECommerce _tipoECommerce;
        public DataBaseEntities _db { get; set; }

        /// <summary>
        /// When a context is passed in, this class and every helper it creates work on the caller's
        /// context and its pending changes; otherwise a new one is created.
        /// </summary>
        public IntegrarPedidos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Blank date strings leave the matching filter field at its default. Any exception,
        /// including validation failures, is rethrown as RegraDeNegocioException carrying the
        /// original message and the original's inner exception.
        /// </summary>
        public void Integrar(string codigoPedido, int codECommerceSelecionado, ECommerces integracao, string clienteCPFCPNJ, string dataInicial = "", string dataFinal = "", string dataUltimaAlteracao = "")
        {
            try
            {
                TAB_ECommerce iTAB_ECommerce;
                Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido;
                Jalritor.Integracoes.ECommerces.Entidades.PedidoFiltros pedidoFiltros = new Jalritor.Integracoes.ECommerces.Entidades.PedidoFiltros();
                pedidoFiltros.CodigoPedido = codigoPedido;
                if (!string.IsNullOrWhiteSpace(dataInicial)) pedidoFiltros.DataInicial = Evvavex.Util.ConversorHelper.Date(dataInicial);
                if (!string.IsNullOrWhiteSpace(dataFinal)) pedidoFiltros.DataFinal = Evvavex.Util.ConversorHelper.Date(dataFinal);
                if (!string.IsNullOrWhiteSpace(dataUltimaAlteracao)) pedidoFiltros.DataUltimaAlteracao = Evvavex.Util.ConversorHelper.Date(dataUltimaAlteracao);
                // The order is fetched from the integration before the store record is loaded, so
                // a failed fetch stops the flow before any database work.
                pedido = integracao.RetornaPedido(pedidoFiltros, clienteCPFCPNJ);

                iTAB_ECommerce = new PesquisarECommerce(_db).Pesquisar(codECommerceSelecionado);
                // Must be set here, before Validar and RetornaCliente, because both of them switch
                // on it.
                _tipoECommerce = iTAB_ECommerce.Tipo;

                Validar(pedido);

                // Trims every address field and fills nulls with defaults ("S/N" for the number,
                // "Bairro não informado" for the district) before the customer is written.
                AjustaEndereco(pedido);

                // Strips punctuation so the value matches the digits-only comparison in
                // RetornaCliente, e.g. CPF "123.456.789-09" becomes "12345678909" and CNPJ
                // "12.345.678/0001-90" becomes "12345678000190". This must run before
                // RetornaCliente.
                pedido.Comprador.CPFCNPJFormatado = (pedido.Comprador.TipoPessoa == Jalritor.Integracoes.ECommerces.Entidades.TipoPessoa.Fisica ? pedido.Comprador.CPF : pedido.Comprador.CNPJ).Replace(".", "").Replace("-", "").Replace("/", "");

                //Aqui verificamos se no caso de ter mais de um cliente que compra com o mesmo CPF/CNPJ, ele pega o cliente que está com o cadastro como Ativo
                ClientesVendedores clienteVendedor = RetornaCliente(pedido);

                // No matching customer: a new one is created. This requires a street in the
                // default address, which AjustaEndereco has already turned from null into "".
                if (clienteVendedor == null)
                {
                    if (string.IsNullOrWhiteSpace(pedido.Comprador.EnderecoDefault.Logradouro))
                        throw new RegraDeNegocioException("O E-Commerce não retornou dados de endereço do cliente do pedido. Realize o cadastro do cliente manualmente no ERP e após, clique novamente para integrar o pedido.");

                    // A new customer always gets the store's default seller. A null seller
                    // converts through ConversorHelper.Int.
                    pedido.CodFuncionarios = Evvavex.Util.ConversorHelper.Int(iTAB_ECommerce.CodFuncionarios);
                    pedido.ImportarInformacoesClientesLetraMaiuscula = Evvavex.Util.ConversorHelper.Bool(iTAB_ECommerce.ImportarInformacoesClientesLetraMaiuscula);

                    // Passes 0 as the customer code, where the update branch below passes the
                    // existing code. Only the returned entity's Cod is used afterwards.
                    var cliente = new GravarClienteECommerce(_db).Gravar(pedido, codECommerceSelecionado, 0);

                    // Only CodClientes is filled. CodVendedores keeps its default and is not read
                    // again in this method.
                    clienteVendedor = new ClientesVendedores()
                    {
                        CodClientes = cliente.Cod,
                    };
                }
                else
                {
                    // The flags are nullable, so "== true" treats null as false. For example, a
                    // customer seller of 7 and a store default of 3 gives 7; a customer seller of
                    // 0 gives 3; if the store default is also null, it gives 0.
                    if (iTAB_ECommerce.IntegrarPedidosPreVendaVendedorCliente == true)
                        pedido.CodFuncionarios = (clienteVendedor.CodVendedores > 0) ? clienteVendedor.CodVendedores : iTAB_ECommerce.CodFuncionarios ?? 0;
                    else
                        pedido.CodFuncionarios = iTAB_ECommerce.CodFuncionarios ?? 0;

                    // An existing customer's data is overwritten with the order's data only when
                    // this store flag is true.
                    if (iTAB_ECommerce.AtualizarDadosCadastroClienteIntegracaoPedido == true)
                        new GravarClienteECommerce(_db).Gravar(pedido, codECommerceSelecionado, clienteVendedor.CodClientes);
                }

                //Caso o e-commerce retorne o código do cliente na integração, preenchemos a tabela intermediaria TAB_ClientesECommerce
                if (clienteVendedor.CodClientes > 0 && !string.IsNullOrWhiteSpace(pedido.Comprador.CodigoClienteIntegracao))
                {
                    // Looks up the existing link row for this customer and store, so that its Cod
                    // is reused. A Cod of 0 is sent when no row exists.
                    var dadosAnteriores = new PesquisarClientesECommerce(_db).Pesquisar(clienteVendedor.CodClientes, codECommerceSelecionado);

                    new GravarClientesECommerce(_db).Gravar(new MV_ClientesECommerce()
                    {
                        Cod = dadosAnteriores?.Cod ?? 0,
                        CodClientes = clienteVendedor.CodClientes,
                        CodECommerce = codECommerceSelecionado,
                        CodigoClienteIntegracao = pedido.Comprador.CodigoClienteIntegracao
                    }, true);
                }

                // Only IntegraCom.Pedido produces an order; every other value of IntegraCom goes
                // to the pre-sale writer.
                if (iTAB_ECommerce.IntegraCom == IntegraCom.Pedido)
                    new GravarPedidoECommerce(_db).Grava(pedido, iTAB_ECommerce);
                else
                    new GravarPreVendaECommerce(_db).Grava(pedido, iTAB_ECommerce);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }

        /// <summary>
        /// Handles each of the three addresses only when it is not null. In each, null strings
        /// become "" except Bairro and Numero, which get the defaults shown. Non-null strings are
        /// trimmed, so an empty string stays empty.
        /// </summary>
        private void AjustaEndereco(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido)
        {
            if (pedido.Comprador.EnderecoDefault != null)
            {
                pedido.Comprador.EnderecoDefault.Logradouro = pedido.Comprador.EnderecoDefault.Logradouro == null ? "" : pedido.Comprador.EnderecoDefault.Logradouro.Trim();
                pedido.Comprador.EnderecoDefault.Bairro = pedido.Comprador.EnderecoDefault.Bairro == null ? "Bairro não informado" : pedido.Comprador.EnderecoDefault.Bairro.Trim();
                pedido.Comprador.EnderecoDefault.PontoReferencia = pedido.Comprador.EnderecoDefault.PontoReferencia == null ? "" : pedido.Comprador.EnderecoDefault.PontoReferencia.Trim();
                pedido.Comprador.EnderecoDefault.CEP = pedido.Comprador.EnderecoDefault.CEP == null ? "" : pedido.Comprador.EnderecoDefault.CEP.Trim();
                pedido.Comprador.EnderecoDefault.Numero = pedido.Comprador.EnderecoDefault.Numero == null ? "S/N" : pedido.Comprador.EnderecoDefault.Numero.Trim();
                pedido.Comprador.EnderecoDefault.Cidade = pedido.Comprador.EnderecoDefault.Cidade == null ? "" : pedido.Comprador.EnderecoDefault.Cidade.Trim();
                pedido.Comprador.EnderecoDefault.Complemento = pedido.Comprador.EnderecoDefault.Complemento == null ? "" : pedido.Comprador.EnderecoDefault.Complemento.Trim();
                pedido.Comprador.EnderecoDefault.Telefone = pedido.Comprador.EnderecoDefault.Telefone == null ? "" : pedido.Comprador.EnderecoDefault.Telefone.Trim();
                pedido.Comprador.EnderecoDefault.Estado = pedido.Comprador.EnderecoDefault.Estado == null ? "" : pedido.Comprador.EnderecoDefault.Estado.Trim();
            }

            if (pedido.Comprador.EnderecoEntrega != null)
            {
                pedido.Comprador.EnderecoEntrega.Logradouro = pedido.Comprador.EnderecoEntrega.Logradouro == null ? "" : pedido.Comprador.EnderecoEntrega.Logradouro.Trim();
                pedido.Comprador.EnderecoEntrega.Bairro = pedido.Comprador.EnderecoEntrega.Bairro == null ? "Bairro não informado" : pedido.Comprador.EnderecoEntrega.Bairro.Trim();
                pedido.Comprador.EnderecoEntrega.PontoReferencia = pedido.Comprador.EnderecoEntrega.PontoReferencia == null ? "" : pedido.Comprador.EnderecoEntrega.PontoReferencia.Trim();
                pedido.Comprador.EnderecoEntrega.CEP = pedido.Comprador.EnderecoEntrega.CEP == null ? "" : pedido.Comprador.EnderecoEntrega.CEP.Trim();
                pedido.Comprador.EnderecoEntrega.Numero = pedido.Comprador.EnderecoEntrega.Numero == null ? "S/N" : pedido.Comprador.EnderecoEntrega.Numero.Trim();
                pedido.Comprador.EnderecoEntrega.Cidade = pedido.Comprador.EnderecoEntrega.Cidade == null ? "" : pedido.Comprador.EnderecoEntrega.Cidade.Trim();
                pedido.Comprador.EnderecoEntrega.Complemento = pedido.Comprador.EnderecoEntrega.Complemento == null ? "" : pedido.Comprador.EnderecoEntrega.Complemento.Trim();
                pedido.Comprador.EnderecoEntrega.Telefone = pedido.Comprador.EnderecoEntrega.Telefone == null ? "" : pedido.Comprador.EnderecoEntrega.Telefone.Trim();
                pedido.Comprador.EnderecoEntrega.Estado = pedido.Comprador.EnderecoEntrega.Estado == null ? "" : pedido.Comprador.EnderecoEntrega.Estado.Trim();
                pedido.Comprador.EnderecoDefault.Estado = pedido.Comprador.EnderecoDefault.Estado == null ? "" : pedido.Comprador.EnderecoDefault.Estado.Trim();

            }

            if (pedido.Comprador.EnderecoPagamento != null)
            {
                pedido.Comprador.EnderecoPagamento.Logradouro = pedido.Comprador.EnderecoPagamento.Logradouro == null ? "" : pedido.Comprador.EnderecoPagamento.Logradouro.Trim();
                pedido.Comprador.EnderecoPagamento.Bairro = pedido.Comprador.EnderecoPagamento.Bairro == null ? "Bairro não informado" : pedido.Comprador.EnderecoPagamento.Bairro.Trim();
                pedido.Comprador.EnderecoPagamento.PontoReferencia = pedido.Comprador.EnderecoPagamento.PontoReferencia == null ? "" : pedido.Comprador.EnderecoPagamento.PontoReferencia.Trim();
                pedido.Comprador.EnderecoPagamento.CEP = pedido.Comprador.EnderecoPagamento.CEP == null ? "" : pedido.Comprador.EnderecoPagamento.CEP.Trim();
                pedido.Comprador.EnderecoPagamento.Numero = pedido.Comprador.EnderecoPagamento.Numero == null ? "S/N" : pedido.Comprador.EnderecoPagamento.Numero.Trim();
                pedido.Comprador.EnderecoPagamento.Cidade = pedido.Comprador.EnderecoPagamento.Cidade == null ? "" : pedido.Comprador.EnderecoPagamento.Cidade.Trim();
                pedido.Comprador.EnderecoPagamento.Complemento = pedido.Comprador.EnderecoPagamento.Complemento == null ? "" : pedido.Comprador.EnderecoPagamento.Complemento.Trim();
                pedido.Comprador.EnderecoPagamento.Telefone = pedido.Comprador.EnderecoPagamento.Telefone == null ? "" : pedido.Comprador.EnderecoPagamento.Telefone.Trim();
                pedido.Comprador.EnderecoPagamento.Estado = pedido.Comprador.EnderecoPagamento.Estado == null ? "" : pedido.Comprador.EnderecoPagamento.Estado.Trim();
                pedido.Comprador.EnderecoDefault.Estado = pedido.Comprador.EnderecoDefault.Estado == null ? "" : pedido.Comprador.EnderecoDefault.Estado.Trim();
            }
        }

        /// <summary>
        /// Calls the single-product overload once per code. The list is not deduplicated, so a
        /// repeated code is visited again.
        /// </summary>
        internal static void GravaProdutoAlteracaoDisponivel(List<int> CodProdutos, DataBaseEntities db)
        {
            foreach (int codProduto in CodProdutos)
            {
                GravaProdutoAlteracaoDisponivel(codProduto, db);
            }
        }

        /// <summary>
        /// Inserts or updates the row with the current time. It never calls SaveChanges, so the
        /// change stays staged on db until the caller saves. When no store record exists, it does
        /// nothing.
        /// </summary>
        internal static void GravaProdutoAlteracaoDisponivel(int CodProduto, DataBaseEntities db)
        {
            //Quando não houver e-commerce cadastrado não executa este código para não poluir o banco de dados
            if (db.TAB_ECommerce.Count() == 0)
                return;

            // If several rows share the product code, only the first one returned is touched.
            TAB_ECommerceProdutosDisponivel produtosDisponivel = db.TAB_ECommerceProdutosDisponivel.Where(x => x.CodProdutos == CodProduto).FirstOrDefault();
            if (produtosDisponivel == null)
            {
                db.TAB_ECommerceProdutosDisponivel.Add(new TAB_ECommerceProdutosDisponivel()
                {
                    CodProdutos = CodProduto,
                    DataUltimaAlteracao = DateTime.Now
                });
            }
            else
            {
                produtosDisponivel.DataUltimaAlteracao = DateTime.Now;
                // Marks the entity Modified explicitly, so the update is sent on the next save
                // even if change tracking has not picked it up.
                db.Entry(produtosDisponivel).State = System.Data.Entity.EntityState.Modified;
            }
        }

        /// <summary>
        /// Projects customers into ClientesVendedores, mapping null seller to 0 and null TipoPessoa
        /// and Ativo to false. It then filters by a predicate chosen by store type. Active
        /// customers come first, so when several share a document or phone an active one wins.
        /// Returns null when none match.
        /// </summary>
        internal ClientesVendedores RetornaCliente(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido)
        {
            IQueryable<ClientesVendedores> query = (from c in _db.TAB_Clientes
                                                    select new ClientesVendedores()
                                                    {
                                                        CodClientes = c.Cod,
                                                        CodVendedores = c.CodVendedores ?? 0,
                                                        TipoPessoa = c.TipoPessoa ?? false,
                                                        CPF = c.CPF,
                                                        CNPJ = c.CNPJ,
                                                        Ativo = c.Ativo ?? false
                                                    });

            // Starts from an always-true predicate, so each And below narrows the result by one
            // condition.
            var predicate = PredicateBuilder.True<ClientesVendedores>();

            switch (_tipoECommerce)
            {
                // This store type matches by phone: customers with TipoPessoa false that own a
                // TAB_Telefones row pointing at TAB_Clientes whose Descricao equals the order
                // phone exactly, with no formatting applied.
                case TipoECommerce.AnotaMeuPedido:
                    {
                        predicate = predicate.And(x => _db.TAB_Telefones
                                                    .Where(tel => (tel.CodCadastro == x.CodClientes && x.TipoPessoa == false) && tel.Descricao.Equals(pedido.CompradorTelefone) && tel.Tabela.Equals("TAB_Clientes"))
                                                    .Select(tel => tel.CodCadastro)
                                                    .Any());
                    }
                    break;
                default:
                    {
                        // In these predicates TipoPessoa false goes with CPF and true with CNPJ.
                        // The match is an exact equality with the digits-only value, so a stored
                        // value that still has punctuation does not match.
                        if (pedido.Comprador.TipoPessoa == Jalritor.Integracoes.ECommerces.Entidades.TipoPessoa.Fisica)
                            predicate = predicate.And(x => x.CPF.Equals(pedido.Comprador.CPFCNPJFormatado) && string.IsNullOrEmpty(x.CPF) == false && x.TipoPessoa == false);
                        else
                            predicate = predicate.And(x => x.CNPJ.Equals(pedido.Comprador.CPFCNPJFormatado) && string.IsNullOrEmpty(x.CNPJ) == false && x.TipoPessoa == true);
                        break;
                    }
            }

            // AsExpandable lets LinqKit expand the composed predicate, including the nested
            // TAB_Telefones subquery, into something Entity Framework can translate to SQL.
            query = query.AsExpandable().Where(predicate).OrderByDescending(x => x.Ativo);

            return query.FirstOrDefault();
        }

        /// <summary>
        /// Stores of type AnotaMeuPedido need a phone and reject orders whose online payment is not
        /// yet approved. Every other type needs at least one of CPF or CNPJ.
        /// </summary>
        private void Validar(Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido)
        {
            switch (_tipoECommerce)
            {
                case TipoECommerce.AnotaMeuPedido:
                    {
                        if (string.IsNullOrWhiteSpace(pedido.CompradorTelefone))
                            throw new RegraDeNegocioException("Telefone não informado no e-commerce.");

                        if (pedido.PossuiPagamentoOnlineNaoAprovado) throw new RegraDeNegocioException("Pagamento online do pedido " + pedido.Numero + " ainda não aprovado!");

                        break;
                    }
                default:
                    {
                        if (string.IsNullOrWhiteSpace(pedido.Comprador.CNPJ) && string.IsNullOrWhiteSpace(pedido.Comprador.CPF))
                            throw new RegraDeNegocioException("CPF/CNPJ não informado no e-commerce.");
                        break;
                    }
            }
        }

        /// <summary>
        /// Groups variant lines by product, integration table code, price, table price and
        /// discount. Each group becomes one non-variant line with the summed quantity and
        /// CodProdutosGradeTipo set to 0; fields outside the key keep the new item's defaults. For
        /// example, variant lines of product 10 with quantities 2 and 3 at the same price merge
        /// into one line of 5, while lines at different prices stay separate. Non-variant lines are
        /// kept as they are, and the result is sorted by product code.
        /// </summary>
        internal static void RemoverVariantes(ref Jalritor.Integracoes.ECommerces.Entidades.Pedido pedido)
        {
            pedido.ListaPedidoItens = pedido.ListaPedidoItens
                        .Where(lista => lista.ProdutoVariante)
                        .GroupBy(lista => new
                        {
                            lista.CodProdutos,
                            lista.CodigoTabelaIntegracao,
                            lista.Preco,
                            lista.PrecoTabela,
                            lista.DescontoPercentual
                        }, (lista => new
                        {
                            lista
                        }))
                        .Select(grupo => new Jalritor.Integracoes.ECommerces.Entidades.PedidoItem()
                        {
                            CodProdutos = grupo.Key.CodProdutos,
                            CodProdutosGradeTipo = 0,
                            ProdutoVariante = false,
                            Quantidade = grupo.Sum(q => q.lista.Quantidade),
                            CodigoTabelaIntegracao = grupo.Key.CodigoTabelaIntegracao,
                            Preco = grupo.Key.Preco,
                            PrecoTabela = grupo.Key.PrecoTabela,
                            DescontoPercentual = grupo.Key.DescontoPercentual
                        })
                .Concat
                (
                  pedido.ListaPedidoItens
                        .Where(x => !x.ProdutoVariante)
                )
                .OrderBy(x => x.CodProdutos)
                .ToList();
        }
    }
}
