/*
 * Adapts a remote e-commerce REST API to the integration layer's own entities. The constructor
 * fixes the base address and builds two token headers, and those headers plus the configuration go
 * to every read helper and to the Metodos classes that push products, invoices and titles. Most
 * read methods fetch raw response lists, drop records flagged as excluded and map the rest to
 * Entidades types. RetornaPedido also rebuilds per-item discounts and surcharges. Each public read
 * method passes a WebException or any other exception to MercosHelper.TratarErro and, when that
 * returns, hands back its result object as built so far.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Mercos.Metodos;
using Jalritor.Integracoes.ECommerces.Mercos.Model;
using System.Net;
using Newtonsoft.Json;
using Jalritor.Util.API.Entidades;
using Evvavex.Util;
using Evvavex.Serialization.Json;

namespace Jalritor.Integracoes.ECommerces.Mercos
{
    class Mercos
    {
        #region Propriedades
        /// <summary>
        /// The caller's configuration object itself, not a copy; the constructor writes WebService
        /// into it, so every Metodos class given this same object sees the chosen base address.
        /// </summary>
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Built once in the constructor and shared by reference with every API call and Metodos
        /// helper, so both token headers travel on every request this instance makes.
        /// </summary>
        private List<ParameterHeader> _parameterHeader = new List<ParameterHeader>();

        #endregion

        #region Construtor
        public Mercos(ECommerceConfiguracao eCommerceConfiguracao)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            // EmpresaAtiva equal to 1000 selects the sandbox base address; any other value selects
            // the production one.
            _eCommerceConfiguracao.WebService = (eCommerceConfiguracao.EmpresaAtiva == 1000) ? "https://sandbox.mercos.com/" : "https://app.mercos.com/";
            _parameterHeader.Add(new ParameterHeader() { Name = "ApplicationToken", Value = eCommerceConfiguracao.ApplicationTokenMercos });
            _parameterHeader.Add(new ParameterHeader() { Name = "CompanyToken", Value = eCommerceConfiguracao.CompanyTokenMercos });
            // ServicePointManager is static, so this sets TLS 1.2 for the whole process, not only
            // for this instance's requests.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        }
        #endregion

        #region Métodos
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();
            try
            {
                var produtos = GetProdutos();
                // Variant Descricao joins every value from every entry of itens_variacoes_nomes
                // with "/". For example, two entries holding "Azul" and "M" give "Azul/M", and an
                // empty list gives an empty string. Excluded products and excluded variants are
                // both dropped, and the variant SKU also serves as its integration code.
                produtoIntegradoRetorno.ListaProdutosIntegrados = produtos.Where(prod => !prod.excluido).Select(prod => new ProdutoIntegrado
                {
                    CodigoProdutoIntegracao = prod.id.ToString(),
                    SKU = prod.codigo,
                    Produto = prod.nome,
                    ListaVariantes = prod.produtos_grade.Where(var => !var.excluido).Select(var => new ProdutoVarianteIntegrado
                    {
                        SKU = var.codigo,
                        CodigoVarianteIntegracao = var.codigo,
                        Descricao = (var.itens_variacoes_nomes.Count > 0) ?
                        String.Join("/", var.itens_variacoes_nomes.SelectMany(x => x.Select(y => y.Value)).ToList()) : String.Empty
                    }).ToList()
                }).ToList();

                // The total is the count after excluded products are removed. The paging values
                // are only echoed from the filter; the whole list is returned unpaged.
                produtoIntegradoRetorno.TotalProdutos = produtoIntegradoRetorno.ListaProdutosIntegrados.Count;
                produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;
            }
            catch (WebException ex)
            {
                MercosHelper.TratarErro(ex);
            }
            catch (Exception e)
            {
                MercosHelper.TratarErro(e.Message);
            }

            return produtoIntegradoRetorno;
        }
        public Entidades.Produto IntegrarProduto(Entidades.Produto produto)
        {
            // The Metodos.Produto step runs first because it yields the product's integration
            // code.
            produto = new Metodos.Produto(_eCommerceConfiguracao, _parameterHeader).Integrar(produto);

            // Images and prices are sent only when the product step left a positive integration
            // code and no error message. Otherwise the product comes back as the first step
            // returned it.
            if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && string.IsNullOrWhiteSpace(produto.MensagemErro))
            {
                produto = new Imagem(_eCommerceConfiguracao, _parameterHeader).Integrar(produto);
                produto = new Precos(_eCommerceConfiguracao, _parameterHeader).Integrar(produto);
            }
            return produto;
        }

        public Entidades.Nota IntegrarNota(Entidades.Nota nota)
        {
            nota = new Metodos.Nota(_eCommerceConfiguracao, _parameterHeader).Integrar(nota);
            return nota;
        }

        public Entidades.Titulo IntegrarTitulo(Entidades.Titulo titulo)
        {
            titulo = new Metodos.Titulo(_eCommerceConfiguracao, _parameterHeader).Integrar(titulo);
            return titulo;
        }

        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            PedidoRetorno pedidoRetorno = new PedidoRetorno();

            try
            {
                // With no start date, the query covers orders changed since midnight today.
                DateTime dataInicial = pedidoFiltros.DataInicial ?? DateTime.Today;

                // The query dictionary carries a fixed status filter, so only orders with that
                // status are listed.
                Dictionary<string, object> dicionario = MontaDicionarioPedidos(dataInicial);

                var pedidos = GetPedidos(dicionario);
                pedidoRetorno.ListaPedidos = pedidos.Select(ped => new Pedido
                {
                    Id = ped.id.ToString(),
                    Numero = ped.numero.ToString(),
                    CompradorNome = ped.cliente_razao_social,
                    CompradorTelefone = ped.cliente_telefone?.FirstOrDefault() ?? String.Empty,
                    DataCriacaoString = ped.data_criacao,
                    Status = ped.status,
                    ValorTotal = ped.total,
                    DataUltimaAlteracao = ped.ultima_alteracao
                })
                .ToList();

                // Unlike products, listed orders are not filtered for exclusion, so the total
                // counts everything the API returned.
                pedidoRetorno.TotalPedidos = pedidos.Count;
                pedidoRetorno.Pagina = pedidoFiltros.PaginaCorrente;
                pedidoRetorno.RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina;
            }
            catch (WebException exWeb)
            {
                MercosHelper.TratarErro(exWeb);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }

            return pedidoRetorno;
        }

        public Pedido RetornaPedido(PedidoFiltros pedidoFiltros)
        {
            Pedido pedido = new Pedido();

            try
            {
                // The lookup window starts at midnight of DataUltimaAlteracao, or of today when it
                // is null. The wanted order is found only if it changed on or after that day and
                // matches the fixed status filter.
                DateTime dataInicial = pedidoFiltros.DataUltimaAlteracao ?? DateTime.Today; 

                Dictionary<string, object> dicionario = MontaDicionarioPedidos(dataInicial);

                var pedidoLocalizado = GetPedidos(dicionario).Where(x => x.id.ToString() == pedidoFiltros.CodigoPedido).FirstOrDefault();
                if (pedidoLocalizado == null)
                {   
                    // The error is thrown as a serialized JSON message. The generic catch below
                    // then passes that message text to TratarErro, and when TratarErro returns,
                    // the caller gets the empty Pedido created at the start.
                    var mensagemErro = JsonHelper.SerializeObject(new Erro
                    { 
                        mensagem = "Pedido não encontrado na Mercos para realizar a integração."
                    }, NullValueHandling.Ignore);

                    throw new Exception(mensagemErro);
                }

                string cpf = string.Empty;
                string cnpj = pedidoLocalizado.cliente_cnpj;
                TipoPessoa tipoPessoa = TipoPessoa.PessoaFisica;
                if (pedidoLocalizado.cliente_cnpj?.Count() > 11)
                {
                    cpf = pedidoLocalizado.cliente_cnpj;
                    tipoPessoa = TipoPessoa.PessoaJuridica;
                    cnpj = string.Empty;
                }

                Comprador comprador = new Comprador 
                {
                    CodigoClienteIntegracao = pedidoLocalizado.cliente_id.ToString(),
                    Nome = pedidoLocalizado.cliente_razao_social,
                    TipoPessoa = tipoPessoa,
                    CPF = cnpj,
                    CNPJ = cpf,
                    Email = pedidoLocalizado.cliente_email != null ? string.Join(";", pedidoLocalizado.cliente_email) : string.Empty
                };

                // Delivery data is used only when an address exists and its id converts to a
                // positive integer. The same flag later decides whether EntregarPara is filled.
                bool entregaCliente = pedidoLocalizado.endereco_entrega != null && ConversorHelper.Int(pedidoLocalizado.endereco_entrega?.id) > 0;

                if (entregaCliente)
                {
                    Endereco enderecoComprador = new Endereco{ 
                        Id = pedidoLocalizado.endereco_entrega?.id ?? 0,
                        Logradouro = pedidoLocalizado.endereco_entrega?.endereco,
                        Numero = pedidoLocalizado.endereco_entrega?.numero,
                        Complemento = pedidoLocalizado.endereco_entrega?.complemento,
                        Bairro = pedidoLocalizado.endereco_entrega?.bairro,
                        Cidade = pedidoLocalizado.endereco_entrega?.cidade,
                        Estado = pedidoLocalizado.endereco_entrega?.estado,
                        CEP = pedidoLocalizado.endereco_entrega?.cep.SomenteNumeros(),
                        Telefone = pedidoLocalizado.cliente_telefone != null ? string.Join(";", pedidoLocalizado.cliente_telefone) : string.Empty,
                        PontoReferencia = string.Empty
                    };

                    comprador.EnderecoDefault =  enderecoComprador;
                }

                // Each item's discount or surcharge is worked out from DescontosAcrescimos and
                // written back onto the response item before mapping. Items with no entries are
                // skipped and keep their incoming values.
                var itens = pedidoLocalizado.itens.Where(x => !x.excluido).ToList();
                decimal valorAcrescimoTotal = 0;
                foreach (var item in itens)
                {
                    decimal descontoAcrescimo = 0;

                    if (item.DescontosAcrescimos.Count == 0)
                        continue;

                    // A single non-negative entry is taken directly as the percentage. For
                    // example, with table price 100, net price 90 and entry 10, ValorDesconto
                    // becomes 10 and DescontoPercentual becomes 10.
                    if (item.DescontosAcrescimos.Count == 1)
                    {
                        descontoAcrescimo = item.DescontosAcrescimos.FirstOrDefault();
                        if(descontoAcrescimo >= 0)
                        {
                            item.ValorDesconto = (item.preco_tabela - item.preco_liquido);
                            item.DescontoPercentual = descontoAcrescimo;
                            continue;
                        }
                    }

                    // Several entries, or a single negative one, are summed. A negative sum is a
                    // surcharge: with table price 100, net price 105 and quantity 2,
                    // ValorAcrescimo is 5 per unit and 10 is added to the order total.
                    descontoAcrescimo = item.DescontosAcrescimos.Sum();
                    if (descontoAcrescimo<0)
                    {
                        item.ValorAcrescimo = (item.preco_liquido - item.preco_tabela);
                        valorAcrescimoTotal += item.ValorAcrescimo * item.quantidade;
                    }
                    else
                    {
                        item.ValorDesconto = (item.preco_tabela - item.preco_liquido);
                        // The percentage is derived from the amounts: table price 100 and net
                        // price 81 give a discount of 19, which is 19 percent. A zero table price
                        // yields 0 instead of dividing by zero.
                        item.DescontoPercentual = item.preco_tabela > 0 ? (item.ValorDesconto / item.preco_tabela) * 100 : 0;
                    }
                }

                // Preco adds back the discount and removes the surcharge, so an adjusted item is
                // priced at table value: 90 + 10 = 100, or 105 - 5 = 100. The adjustment is
                // carried separately in DescontoPercentual or in the order's ValorAcrescimos.
                List<PedidoItem> pedidoItens = itens.Select(item => new PedidoItem
                {
                    Nome = item.produto_nome,
                    CodigoIntegracao = item.produto_id.ToString(),
                    Quantidade = item.quantidade,
                    Preco = (item.preco_liquido - item.ValorAcrescimo + item.ValorDesconto),
                    PrecoTabela = item.preco_tabela,
                    DescontoPercentual = item.DescontoPercentual,
                    ObservacoesNF = item.observacoes ?? string.Empty,
                    CodigoTabelaIntegracao = item.tabela_preco_id.ToString(),
                    ProdutoVariante = (string.IsNullOrEmpty(item.grupo_grades) ? false : true)
                }).ToList();

                // Freight above zero marks the order CIF, and a missing or zero freight marks it
                // FOB. Status "0" maps to Cancelado and every other status to Aprovado.
                // Header-level discounts stay 0 because discounts are carried per item.
                pedido = new Pedido
                {
                    Id = pedidoLocalizado.id.ToString(),
                    Numero = pedidoLocalizado.numero.ToString(),
                    DataCriacao = ConversorHelper.Date(pedidoLocalizado.data_criacao),
                    CompradorNome = pedidoLocalizado.cliente_razao_social,
                    CompradorTelefone = pedidoLocalizado.cliente_telefone?.FirstOrDefault() ?? string.Empty,
                    ValorFrete = pedidoLocalizado.valor_frete ?? 0,
                    TipoFrete = (pedidoLocalizado.valor_frete ?? 0) > 0 ? TipoFrete.CIF : TipoFrete.FOB,
                    ValorDescontos = 0,
                    ValorAcrescimos = valorAcrescimoTotal,
                    ValorTotal = pedidoLocalizado.total,
                    Status = pedidoLocalizado.status,
                    TipoStatus = TipoStatus.Aberto,
                    Situacao = (pedidoLocalizado.status == "0") ? TipoSituacao.Cancelado : TipoSituacao.Aprovado,
                    Comprador = comprador,
                    ListaPedidoItens = pedidoItens,
                    EntregarPara = entregaCliente ? pedidoLocalizado.cliente_razao_social : string.Empty,
                    FormaDePagamento = pedidoLocalizado.condicao_pagamento ?? String.Empty,
                    Observacoes = pedidoLocalizado.observacoes,
                    CodigoFuncionarioIntegracao = pedidoLocalizado.criador_id.ToString(),
                    CodigoNaturezaOperacaoIntegracao = pedidoLocalizado.tipo_pedido_id.ToString()
                };
            }
            catch (WebException exWeb)
            {
                MercosHelper.TratarErro(exWeb);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }

            return pedido;
        }

        public List<TabelaPreco> RetornaTabelasPrecos()
        {
            List<TabelaPreco> listaTabelaPreco = new List<TabelaPreco>();

            try
            {
                var tabelasPrecos = GetTabelasPrecos();

                listaTabelaPreco = tabelasPrecos.Where(tp => !tp.excluido).Select(tp => new TabelaPreco
                {
                    Descricao = tp.nome,
                    IntegracaoID = tp.id.ToString()
                }).ToList();
            }
            catch (WebException exWeb)
            {
                MercosHelper.TratarErro(exWeb);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }

            return listaTabelaPreco;
        }
        public List<Entidades.Categoria> RetornaCategorias()
        {
            List<Entidades.Categoria> listaCategorias = new List<Entidades.Categoria>();

            try
            {
                var categorias = GetCategorias();

                // Excluded categories and ids of zero or less are removed before the tree is
                // built, so any child whose parent was removed is never reached.
                categorias = categorias.Where(x => !x.excluido && x.id > 0).ToList();

                listaCategorias = MontaCategorias(categorias);
            }
            catch (WebException exWeb)
            {
                MercosHelper.TratarErro(exWeb);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }

            return listaCategorias;
        }

        public List<NaturezaOperacao> RetornaNaturezasOperacao()
        {
            List<NaturezaOperacao> listaNaturezaOperacao = new List<NaturezaOperacao>();

            try
            {
                var listaTiposPedidos = GetTiposPedidos();

                listaNaturezaOperacao = listaTiposPedidos.Where(tp => !tp.excluido).Select(tp => new NaturezaOperacao
                {
                    Descricao = tp.nome,
                    IntegracaoID = tp.id.ToString()
                }).ToList();
            }
            catch (WebException exWeb)
            {
                MercosHelper.TratarErro(exWeb);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }

            return listaNaturezaOperacao;
        }

        public List<Funcionarios> RetornaFuncionarios()
        {
            List<Funcionarios> listaFuncionarios = new List<Funcionarios>();

            try
            {
                var listaUsuerios = GetUsuarios();

                listaFuncionarios = listaUsuerios.Where(tp => !tp.excluido).Select(tp => new Funcionarios
                {
                    Descricao = tp.nome,
                    IntegracaoID = tp.id.ToString()
                }).ToList();
            }
            catch (WebException exWeb)
            {
                MercosHelper.TratarErro(exWeb);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }

            return listaFuncionarios;
        }
        #endregion

        #region Métodos Auxiliares
        private Dictionary<string, object> MontaDicionarioPedidos(DateTime dataInicial)
        {
            // Only the date part is kept, so the time always formats as 00:00:00 and the filter
            // starts at midnight.
            string strDtInicial = dataInicial.Date.ToString("yyyy-MM-dd HH:mm:ss");

            Dictionary<string, object> dicionario = new Dictionary<string, object>()
            {
                { "alterado_apos", strDtInicial },
                { "status", "2"}
            };

            return dicionario;
        }

        /// <summary>
        /// Builds the tree recursively: each call collects the categories whose parent id equals
        /// categoriaPai, with a null parent counted as 0, and recurses on each one's id. It starts
        /// from the roots with 0 and scans the full list on every call.
        /// </summary>
        private List<Jalritor.Integracoes.ECommerces.Entidades.Categoria> MontaCategorias(List<CategoriaResponse> categorias, int categoriaPai = 0)
        {
            List<Jalritor.Integracoes.ECommerces.Entidades.Categoria> listaCategorias = new List<Jalritor.Integracoes.ECommerces.Entidades.Categoria>();
            var categoriasDoPai = categorias.Where(x => (x.categoria_pai_id ?? 0)== categoriaPai).ToList();
            foreach (var item in categoriasDoPai)
            {                
                listaCategorias.Add(new Entidades.Categoria
                {
                    Cod = item.id.ToString(),
                    Descricao = item.nome,
                    CodCategoriaPai = item.categoria_pai_id.ToString(),
                    CategoriasFilhas = MontaCategorias(categorias, item.id)
                });
            }

            return listaCategorias;
        }
        #endregion

        #region Métodos Requisição APIs
        /// <summary>
        /// Every request helper sends the base address and the shared token headers through
        /// MercosHelper.Get. Only GetPedidos also sends query parameters.
        /// </summary>
        private List<ProdutoResponse> GetProdutos()
        {
            return MercosHelper.Get<ProdutoResponse>(_eCommerceConfiguracao.WebService, "api/v1/produtos", _parameterHeader);
        }

        private List<PedidoResponse> GetPedidos(Dictionary<string, object> dicionario)
        {
            return MercosHelper.Get<PedidoResponse>(_eCommerceConfiguracao.WebService, "api/v2/pedidos", _parameterHeader, dicionario);
        }

        private List<CategoriaResponse> GetCategorias()
        {
            return MercosHelper.Get<CategoriaResponse>(_eCommerceConfiguracao.WebService, "api/v1/categorias", _parameterHeader);
        }
        private List<TabelaPrecoResponse> GetTabelasPrecos()
        {
            return MercosHelper.Get<TabelaPrecoResponse>(_eCommerceConfiguracao.WebService, "api/v1/tabelas_preco", _parameterHeader);
        }

        private List<TipoPedidoResponse> GetTiposPedidos()
        {
            return MercosHelper.Get<TipoPedidoResponse>(_eCommerceConfiguracao.WebService, "api/v1/pedidos/tipo", _parameterHeader);
        }

        private List<UsuarioResponse> GetUsuarios()
        {
            return MercosHelper.Get<UsuarioResponse>(_eCommerceConfiguracao.WebService, "api/v1/usuarios", _parameterHeader);
        }
        #endregion
    }
}
