/*
 * Wraps the Loja Integrada store API so the program can push grades, their variations, products
 * and images, and read back paged lists of grades, products and orders plus single grade and order
 * details. The constructor fixes the base URL and the two keys, and every method reuses them. Each
 * read builds a query with format=json and both keys, sends a GET through Comunicacao,
 * deserializes the JSON into the Model classes and maps it onto Entidades types. Writes go to the
 * Metodos classes in a set order: grade before variations, parent product before children, and
 * images last. When anything inside a read's try block throws, the exception goes to
 * LojaIntegradaHelper.TrataErro; if that returns, the method hands back whatever it had filled in
 * so far.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Model;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Metodos;
using Jalritor.Util.API;
using Jalritor.Integracoes.ECommerces.Entidades;
using Evvavex.Serialization.Json;
using System.Threading;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada
{
    /// <summary>
    /// Holds no state beyond the three values fixed in the constructor, so the same instance can
    /// serve many calls.
    /// </summary>
    internal class LojaIntegrada
    {
        /// <summary>
        /// Base address without a trailing slash; endpoint paths such as "/grades/" are appended to
        /// it as they stand.
        /// </summary>
        string urlComunicacao;
        /// <summary>
        /// Sent as the chave_api query parameter on every read and passed to every Metodos object.
        /// </summary>
        string chaveApi;
        /// <summary>
        /// Sent as the chave_aplicacao query parameter on every read and passed to every Metodos
        /// object.
        /// </summary>
        string chaveAplicacao;

        public LojaIntegrada(string urlComunicacao, string chaveApi, string chaveAplicacao)
        {
            // Only one trailing slash is cut: "base/" becomes "base", so "base" + "/grades/" does
            // not give a double slash. The argument must not be null.
            if (urlComunicacao.LastIndexOf("/") == urlComunicacao.Length - 1)
                this.urlComunicacao = urlComunicacao.Remove(urlComunicacao.LastIndexOf("/"));
            else
                this.urlComunicacao = urlComunicacao;
            this.chaveApi = chaveApi;
            this.chaveAplicacao = chaveAplicacao;
        }

        /// <summary>
        /// Creates or updates the grade first; its variations are only sent once the grade has a
        /// positive store code, and that code tells the variation call which grade they belong to.
        /// </summary>
        public Entidades.Grade IntegrarGrade(Entidades.Grade grade)
        {
            grade = new Metodos.Grade(urlComunicacao, chaveApi, chaveAplicacao).Integrar(grade);

            // A code of zero or less means the grade was not created, so the variations are
            // skipped and the grade is returned as Metodos.Grade left it.
            if (grade.CodigoGradeIntegracao > 0)
                grade = new Metodos.Variacao(urlComunicacao, chaveApi, chaveAplicacao, grade.CodigoGradeIntegracao).Integrar(grade);

            return grade;
        }

        /// <summary>
        /// Reads one page of grades, with the page number counted from zero.
        /// </summary>
        public GradeRetorno RetornaGrades(GradeFiltros gradeFiltros)
        {
            GradeRetorno gradeRetorno = new GradeRetorno();

            // Page size must be non-zero and at most 20; the check runs before any request is
            // sent.
            if (gradeFiltros.RegistrosPorPagina > 20 || gradeFiltros.RegistrosPorPagina == 0)
                throw new Exception("Sua Loja Integrada pode retornar no máximo 20 grades por consulta.");

            Dictionary<string, object> parameters = new Dictionary<string, object>();

            parameters = new Dictionary<string, object>();
            parameters.Add("format", "json");
            parameters.Add("chave_api", chaveApi);
            parameters.Add("chave_aplicacao", chaveAplicacao);
            parameters.Add("limit", gradeFiltros.RegistrosPorPagina);
            // Offset is page times page size: page 2 with 20 per page asks for offset 40.
            parameters.Add("offset", (gradeFiltros.PaginaCorrente) * gradeFiltros.RegistrosPorPagina);

            GetGradeResponse grade;
            string resultado;
            try
            {
                grade = new GetGradeResponse();
                resultado = new Comunicacao(urlComunicacao, "/grades/", "").GetAsync(parameters);
                // Blocks the calling thread for one second after each request, so calls through
                // this class are spaced at least that far apart.
                Thread.Sleep(1000);
                grade = JsonHelper.DeserializeObject<GetGradeResponse>(resultado);
                gradeRetorno.TotalGrades = grade.meta.total_count;
                // Pagina is the offset divided by the page size.
                // With offset 40, limit 20 and total_count 100 it comes out as 2. The
                // ternary only keeps the division from failing when the store reports a zero
                // limit.
                gradeRetorno.Pagina = grade.meta.offset / (grade.meta.limit == 0 ? 1 : grade.meta.limit);
                gradeRetorno.RegistrosPorPagina = grade.meta.limit;
                // Each store grade keeps its id, internal name and visible name.
                gradeRetorno.ListaGrades = grade.objects.Select(item => new GradeIntegrada()
                    {
                        Cod = item.id,
                        NomeVisivel = item.nome_visivel,
                        Nome = item.nome
                    }).ToList();
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }

            return gradeRetorno;
        }

        /// <summary>
        /// Reads the variations of one grade by its store code, with no limit or offset in the
        /// query.
        /// </summary>
        public GradeTipoRetorno RetornaGradeTipos(GradeTipoFiltros gradeTipoFiltros)
        {
            GradeTipoRetorno gradeTipoRetorno = new GradeTipoRetorno();

            Dictionary<string, object> parameters = new Dictionary<string, object>();

            parameters = new Dictionary<string, object>();
            parameters.Add("format", "json");
            parameters.Add("chave_api", chaveApi);
            parameters.Add("chave_aplicacao", chaveAplicacao);

            GetGradeDetalhesResponse grade;
            string resultado;
            try
            {
                grade = new GetGradeDetalhesResponse();
                // The grade code goes into the path, so a code of 0 requests "/grades/0".
                resultado = new Comunicacao(urlComunicacao, "/grades/" + gradeTipoFiltros.CodigoGradeIntegracao.ToString(), "").GetAsync(parameters);
                Thread.Sleep(1000);
                grade = JsonHelper.DeserializeObject<GetGradeDetalhesResponse>(resultado);
                // All variations arrive in one response, so the total is just the size of that
                // list.
                gradeTipoRetorno.TotalGradesTipo = grade.variacoes.Count();
                // Page and page size are copied back from the filters and are not applied to the
                // list.
                gradeTipoRetorno.Pagina = gradeTipoFiltros.PaginaCorrente;
                gradeTipoRetorno.RegistrosPorPagina = gradeTipoFiltros.RegistrosPorPagina;
                gradeTipoRetorno.ListaGradesTipos = grade.variacoes.Select(variacao => new GradeTipoIntegrada()
                    {
                        Cod = variacao.id,
                        Nome = variacao.nome
                    }).ToList();
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }

            return gradeTipoRetorno;
        }

        /// <summary>
        /// Integrates a product. Without variants it is sent as a single product; with variants, a
        /// parent is sent first and then the children under it.
        /// </summary>
        public Entidades.Produto IntegrarProduto(Entidades.Produto produto, ECommerceConfiguracao configuracao)
        {
            if (produto.Variantes.Count() == 0)
            {
                produto = new Metodos.Produto(urlComunicacao, chaveApi, chaveAplicacao, configuracao).Integrar(produto);
            }
            else
            {
                // Every variant shares the product's grade, so one missing grade code blocks them
                // all; the message names the grade of the first variant.
                if (produto.CodigoGradeIntegracao == 0)
                    throw new Exception(string.Format("Grade {0} não integrada! Integre ou associe a grade antes de integrar o produto!", produto.Variantes.First().DescricaoGrade));

                // The first variant without a variation code stops the whole product before
                // anything is sent. Its name shows Linha alone, or Linha/Coluna when Coluna is
                // set.
                foreach (ProdutoVariante variante in produto.Variantes)
                    if (variante.CodigoVariacaoIntegracao == 0)
                        throw new Exception(string.Format("Grade tipo {0} não integrada! Integre ou associe a grade tipo antes de integrar o produto!", variante.Linha + (string.IsNullOrEmpty(variante.Coluna) ? "" : "/" + variante.Coluna)));

                produto = new ProdutoPai(urlComunicacao, chaveApi, chaveAplicacao, configuracao).Integrar(produto);

                // The children need the parent's numeric store code; if that converts to zero or
                // less, no child is sent.
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0)
                {
                    produto = new ProdutoFilho(urlComunicacao, chaveApi, chaveAplicacao, ConversorHelper.Int(produto.CodigoProdutoIntegracao), produto.CodigoGradeIntegracao, configuracao).Integrar(produto);
                }
            }

            // Images are sent only when the product has a store code and no error message. The
            // return value of the image call is not assigned.
            if (string.IsNullOrEmpty(produto.MensagemErro) && ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0)
            {
                new Metodos.Imagem(urlComunicacao, chaveApi, chaveAplicacao).Integrar(produto);
            }

            return produto;
        }

        /// <summary>
        /// Reads one page of products, with the page counted from zero and an optional SKU filter.
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();

            // Same range rule as for grades: page size must be 1 to 20.
            if (produtoIntegradoFiltros.RegistrosPorPagina > 20 || produtoIntegradoFiltros.RegistrosPorPagina == 0)
                throw new Exception("Sua Loja Integrada pode retornar no máximo 20 produtos por consulta.");

            Dictionary<string, object> parameters = new Dictionary<string, object>();

            parameters = new Dictionary<string, object>();
            parameters.Add("format", "json");
            parameters.Add("chave_api", chaveApi);
            parameters.Add("chave_aplicacao", chaveAplicacao);
            parameters.Add("limit", produtoIntegradoFiltros.RegistrosPorPagina);
            parameters.Add("offset", produtoIntegradoFiltros.PaginaCorrente * produtoIntegradoFiltros.RegistrosPorPagina);
            // The sku parameter is added only when a SKU is given, so an empty SKU lists every
            // product.
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.SKU))
                parameters.Add("sku", produtoIntegradoFiltros.SKU);
            // A name filter is rejected before any request is made.
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.Nome))
                throw new Exception("Sua Loja Integrada não permite filtrar pelo nome.");

            GetProdutoResponse produtos;
            string resultado;
            try
            {
                produtos = new GetProdutoResponse();
                resultado = new Comunicacao(urlComunicacao, "/produto/", "").GetAsync(parameters);
                Thread.Sleep(1000);
                produtos = JsonHelper.DeserializeObject<GetProdutoResponse>(resultado);
                produtoIntegradoRetorno.TotalProdutos = produtos.meta.total_count;
                produtoIntegradoRetorno.Pagina = produtos.meta.offset / (produtos.meta.limit == 0 ? 1 : produtos.meta.limit);
                produtoIntegradoRetorno.RegistrosPorPagina = produtos.meta.limit;
                // The numeric store id becomes a string to fit CodigoProdutoIntegracao.
                produtoIntegradoRetorno.ListaProdutosIntegrados = produtos.objects.Select(prod => new ProdutoIntegrado()
                    {
                        CodigoProdutoIntegracao = prod.id.ToString(),
                        SKU = prod.sku,
                        Produto = prod.nome
                    }).ToList();
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }

            return produtoIntegradoRetorno;
        }

        /// <summary>
        /// Reads one page of orders, optionally filtered by status and by a range of creation
        /// dates.
        /// </summary>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            PedidoRetorno pedidoRetorno = new PedidoRetorno();

            if (pedidoFiltros.RegistrosPorPagina > 20 || pedidoFiltros.RegistrosPorPagina == 0)
                throw new Exception("Sua Loja Integrada pode retornar no máximo 20 pedidos por consulta.");

            Dictionary<string, object> parameters = new Dictionary<string, object>();

            parameters = new Dictionary<string, object>();
            parameters.Add("format", "json");
            parameters.Add("chave_api", chaveApi);
            parameters.Add("chave_aplicacao", chaveAplicacao);
            parameters.Add("limit", pedidoFiltros.RegistrosPorPagina);
            parameters.Add("offset", pedidoFiltros.PaginaCorrente * pedidoFiltros.RegistrosPorPagina);
            // A leading minus asks for descending numero, so page 0 holds the highest order
            // numbers.
            parameters.Add("order_by", "-numero");
            if (!string.IsNullOrEmpty(pedidoFiltros.Status))
                parameters.Add("situacao_id", pedidoFiltros.Status);
            if (pedidoFiltros.DataInicial != null)
                parameters.Add("since_criado", ConversorHelper.Date(pedidoFiltros.DataInicial.ToString()).ToString("yyyy-MM-ddTHH:mm:ss"));
            if (pedidoFiltros.DataFinal != null)
                parameters.Add("until_criado", ConversorHelper.Date(pedidoFiltros.DataFinal.ToString()).ToString("yyyy-MM-ddT23:59:59"));

            GetPedidoResponse pedidos;
            string resultado;
            try
            {
                pedidos = new GetPedidoResponse();
                // Unlike the other list reads, no pause follows this request.
                resultado = new Comunicacao(urlComunicacao, "/pedido/search", "").GetAsync(parameters);
                pedidos = JsonHelper.DeserializeObject<GetPedidoResponse>(resultado);
                pedidoRetorno.TotalPedidos = pedidos.meta.total_count;
                pedidoRetorno.Pagina = pedidos.meta.offset / (pedidos.meta.limit == 0 ? 1 : pedidos.meta.limit);
                pedidoRetorno.RegistrosPorPagina = pedidos.meta.limit;
                // Id and Numero both take the order number, the phone is left blank and Status
                // holds only the situation id; RetornaPedido fills in the full details.
                pedidoRetorno.ListaPedidos = pedidos.objects.Select(ped => new Entidades.Pedido()
                    {
                        Id = ped.numero.ToString(),
                        Numero = ped.numero.ToString(),
                        CompradorNome = ped.cliente,
                        CompradorTelefone = "",
                        DataCriacaoString = ped.data_criacao.ToString(),
                        Status = ped.situacao.id.ToString(),
                        ValorTotal = ped.valor_total
                    }).ToList();
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }

            return pedidoRetorno;
        }

        /// <summary>
        /// Reads one order by filtros.CodigoPedido and builds a full Pedido with buyer, address,
        /// items, freight and payment data.
        /// </summary>
        public Entidades.Pedido RetornaPedido(PedidoFiltros filtros)
        {
            Entidades.Pedido pedido = new Entidades.Pedido();

            Dictionary<string, object> parameters = new Dictionary<string, object>();

            parameters = new Dictionary<string, object>();
            parameters.Add("format", "json");
            parameters.Add("chave_api", chaveApi);
            parameters.Add("chave_aplicacao", chaveAplicacao);

            GetPedidoDetalhesResponse pedidoRetornado;
            string resultado;
            try
            {
                pedidoRetornado = new GetPedidoDetalhesResponse();
                // The order code goes straight into the path.
                resultado = new Comunicacao(urlComunicacao, "/pedido/" + filtros.CodigoPedido, "").GetAsync(parameters);
                pedidoRetornado = JsonHelper.DeserializeObject<GetPedidoDetalhesResponse>(resultado);

                // One address object is built from the delivery address and used below as the
                // default, delivery and payment address. Its phone is the customer's mobile, or
                // the main phone when the mobile is empty. The CEP keeps digits only.
                Entidades.Endereco endereco = new Entidades.Endereco() {
                    Id = pedidoRetornado.endereco_entrega.id,
                    Logradouro = pedidoRetornado.endereco_entrega.endereco, 
                    Numero = pedidoRetornado.endereco_entrega.numero,
                    Complemento = pedidoRetornado.endereco_entrega.complemento,
                    Bairro = pedidoRetornado.endereco_entrega.bairro,
                    PontoReferencia = pedidoRetornado.endereco_entrega.referencia,
                    Cidade = pedidoRetornado.endereco_entrega.cidade,
                    CEP = TextoHelper.SomenteNumeros(pedidoRetornado.endereco_entrega.cep),
                    Telefone = string.IsNullOrEmpty(pedidoRetornado.cliente.telefone_celular) ? pedidoRetornado.cliente.telefone_principal : pedidoRetornado.cliente.telefone_celular,
                    Estado = pedidoRetornado.endereco_entrega.estado
                };

                Entidades.Comprador comprador = new Entidades.Comprador() {
                    Nome = pedidoRetornado.cliente.nome,
                    TipoPessoa = string.IsNullOrEmpty(pedidoRetornado.cliente.cpf) ? Entidades.TipoPessoa.PessoaJuridica : Entidades.TipoPessoa.PessoaFisica,
                    CPF = TextoHelper.SomenteNumeros(pedidoRetornado.cliente.cpf),
                    CNPJ = TextoHelper.SomenteNumeros(pedidoRetornado.cliente.cnpj),
                    Email = pedidoRetornado.cliente.email,
                    EnderecoDefault = endereco,
                    EnderecoEntrega = endereco,
                    EnderecoPagamento = endereco
                };

                List<PedidoItem> listaPedidoItens = new List<PedidoItem>();
                // Each item makes its own call through RetornaCodigoIntegracaoItem to resolve the
                // product code, so an order with five items makes five extra requests after the
                // order itself.
                foreach(Model.Item item in pedidoRetornado.itens)
                {
                    listaPedidoItens.Add(new PedidoItem()
                    {
                        Nome = item.nome,
                        CodigoIntegracao = LojaIntegradaHelper.RetornaCodigoIntegracaoItem(item.produto.ToString(), urlComunicacao, chaveApi, chaveAplicacao).ToString(),
                        Quantidade = ConversorHelper.Decimal_SeparadorPonto(item.quantidade),
                        Preco = ConversorHelper.Decimal_SeparadorPonto(item.preco_venda),
                        ProdutoVariante = !string.IsNullOrEmpty(item.produto_pai),
                    });
                }

                // If anything above throws, pedido stays the empty Pedido created at the top of
                // the method.
                pedido = new Entidades.Pedido()
                {
                    Id = pedidoRetornado.numero.ToString(),
                    Numero = pedidoRetornado.numero.ToString(),
                    DataCriacao = pedidoRetornado.data_criacao,
                    CompradorNome = pedidoRetornado.cliente.nome,
                    CompradorTelefone = string.IsNullOrEmpty(pedidoRetornado.cliente.telefone_celular) ? pedidoRetornado.cliente.telefone_principal : pedidoRetornado.cliente.telefone_celular,
                    ValorFrete = pedidoRetornado.envios.Sum(x => x.valor),
                    TipoFrete = Entidades.TipoFrete.ContratacaoFreteDestinatario,
                    ValorDescontos = ConversorHelper.Decimal_SeparadorPonto(pedidoRetornado.valor_desconto),
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(pedidoRetornado.valor_total),
                    Status = pedidoRetornado.situacao.id + " - " + pedidoRetornado.situacao.nome,
                    TipoStatus = pedidoRetornado.situacao.final ? Entidades.TipoStatus.Finalizado : Entidades.TipoStatus.Aberto,
                    Situacao = pedidoRetornado.situacao.cancelado ? Entidades.TipoSituacao.Cancelado : Entidades.TipoSituacao.Aguardando,
                    Comprador = comprador,
                    ListaPedidoItens = listaPedidoItens,
                    EntregarPara = pedidoRetornado.endereco_entrega.nome,
                    FormaDeEnvio = LojaIntegradaHelper.RetornaFormaDeEnvio(pedidoRetornado.envios),
                    FormaDePagamento = LojaIntegradaHelper.RetornaFormaDePagamento(pedidoRetornado.pagamentos),
                    BandeiraCartao = LojaIntegradaHelper.RetornaBandeiraCartao(pedidoRetornado.pagamentos),
                    Observacoes = pedidoRetornado.cliente_obs
                };
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }

            return pedido;
        }
    }

    namespace Model
    {
        /// <summary>
        /// Shape of an error body: a single error text.
        /// </summary>
        public class ErroResponse
        {
            public string error { get; set; }
        }

        /// <summary>
        /// Detail of one grade as RetornaGradeTipos reads it; only the variacoes list is used
        /// there.
        /// </summary>
        public class GetGradeDetalhesResponse
        {
            public int id { get; set; }
            public int? id_externo { get; set; }
            public string nome { get; set; }
            public string nome_visivel { get; set; }
            public string resource_uri { get; set; }
            /// <summary>
            /// Each entry becomes a GradeTipoIntegrada with id and nome; the count of this list is
            /// the reported total.
            /// </summary>
            public List<Variaco> variacoes { get; set; }
        }

        /// <summary>
        /// One variation inside a grade detail; grade holds a reference to its parent grade as
        /// text.
        /// </summary>
        public class Variaco
        {
            public string grade { get; set; }
            public int id { get; set; }
            public int? id_externo { get; set; }
            public string nome { get; set; }
            public string resource_uri { get; set; }
        }

        /// <summary>
        /// Page of grades: meta carries offset, limit and total_count for the paging math, and
        /// objects holds the page's rows.
        /// </summary>
        class GetGradeResponse
        {
            public MetaResponse meta { get; set; }
            public List<ObjectGrade> objects { get; set; }
        }

        /// <summary>
        /// One row of the grade list; RetornaGrades maps id, nome and nome_visivel.
        /// </summary>
        public class ObjectGrade
        {
            public int id { get; set; }
            public int? id_externo { get; set; }
            public string nome { get; set; }
            public string nome_visivel { get; set; }
            public string resource_uri { get; set; }
        }

        /// <summary>
        /// Order detail read by RetornaPedido. Money fields are strings and are parsed with the
        /// dot-separator converter; only data_expiracao is nullable among the dates.
        /// </summary>
        class GetPedidoDetalhesResponse
        {
            public Cliente cliente { get; set; }
            public string cliente_obs { get; set; }
            public object cupom_desconto { get; set; }
            public DateTime data_criacao { get; set; }
            public DateTime? data_expiracao { get; set; }
            public DateTime data_modificacao { get; set; }
            public Endereco_Entrega endereco_entrega { get; set; }
            /// <summary>
            /// Summed for the freight value and passed to the helper that picks the shipping
            /// method.
            /// </summary>
            public List<Envio> envios { get; set; }
            public object id_anymarket { get; set; }
            public object id_externo { get; set; }
            public List<Item> itens { get; set; }
            public int numero { get; set; }
            /// <summary>
            /// Passed to the helpers that pick the payment method and the card brand.
            /// </summary>
            public List<Pagamento> pagamentos { get; set; }
            public string peso_real { get; set; }
            public string resource_uri { get; set; }
            public SituacaoResponse situacao { get; set; }
            public object utm_campaign { get; set; }
            public string valor_desconto { get; set; }
            public string valor_envio { get; set; }
            public string valor_subtotal { get; set; }
            public string valor_total { get; set; }
        }

        /// <summary>
        /// Shipping method inside a shipment, with a numeric id and a name; code and tipo stay
        /// untyped.
        /// </summary>
        class Forma_Envio
        {
            public object code { get; set; }
            public int id { get; set; }
            public string nome { get; set; }
            public object tipo { get; set; }
        }

        /// <summary>
        /// Pair of flags for whether something is active and available.
        /// </summary>
        class Configuracoes
        {
            public bool ativo { get; set; }
            public bool disponivel { get; set; }
        }

        /// <summary>
        /// Model, Metodos and Entidades each have a type named Produto in scope here, which is why
        /// the class above always writes Entidades.Produto or Metodos.Produto in full.
        /// </summary>
        class Produto
        {
            public int id_externo { get; set; }
            public string resource_uri { get; set; }
        }
    }
}
