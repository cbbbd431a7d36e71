/*
 * Reads orders, customers and order items from the ordering platform and turns each JSON reply
 * into the program's Entidades objects. Every public Retorna method builds a Comunicacao for
 * baseUrl plus one path, attaches credencialBasic as the Basic header and performs a GET. It then
 * deserializes the text with JsonHelper into a Model type and copies the fields it needs onto a
 * newly built entity. Three of them read the same /ordens/item/{id} path and differ in the model
 * the reply is parsed into, so the caller has to pick the method that matches the item. All five
 * share one error shape: a WebException comes out as a new WebException carrying the HTTP error
 * body when the server sent one, and any other failure is rethrown with the same message and the
 * original as inner exception.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Auryn.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text;

namespace Jalritor.Integracoes.Auryn
{
    /// <summary>
    /// Client for the ordering platform's REST API. Every read sends the Base64 login and password
    /// as a Basic credential, so the instance must be built with the login and password it
    /// authenticates with.
    /// </summary>
    public class Auryn
    {
        private string baseUrl;
        private string login;
        private string senha;
        /// <summary>
        /// Value every Retorna method sends as the Basic credential; it is assigned only in the
        /// constructor.
        /// </summary>
        private string credencialBasic;
        /// <summary>
        /// Public copy of the credential. The constructor sets it to the same Base64 text as
        /// credencialBasic, and only SolicitarToken replaces it.
        /// </summary>
        public string token { get; private set; }

        /// <summary>
        /// Stores both credentials and computes the Basic value once. No request is made here, so a
        /// wrong login or password only becomes visible when the first request is answered.
        /// </summary>
        public Auryn(string login, string senha)
        {
            this.login = login;
            this.senha = senha;
            // HTTP Basic form: the UTF-8 bytes of login, a colon and senha, Base64-encoded. For
            // login "ana" and senha "x1" the text "ana:x1" becomes "YW5hOngx". A null login or
            // senha is concatenated as empty text, and a colon inside login cannot be told apart
            // from the separator by the receiver.
            token = Convert.ToBase64String(Encoding.UTF8.GetBytes(login + ":" + senha));
            credencialBasic = token;
            // Fixed base address; each Comunicacao is given it together with a separate path such
            // as /ordens.
            baseUrl = "https://pedidos.example/v1";
        }

        private void SolicitarToken()
        {
            try
            {
                // The Login object is serialized as built here, with user_name and password taken
                // from the constructor's arguments.
                Login login = new Login();
                login.user_name = this.login;
                login.password = senha;
                string loginParams = JsonHelper.SerializeObject(login);

                Comunicacao comunicacao = new Comunicacao(baseUrl, "/api/v1/users/login", "");

                string response = comunicacao.PostJsonAsync(loginParams);

                LoginResponse loginResponse = JsonHelper.DeserializeObject<LoginResponse>(response);

                // Overwrites the Base64 credential set in the constructor. Later reads keep
                // sending the Base64 credential as Basic.
                token = loginResponse.token;

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }

        private void EnviarDados(string urlApi, Item item, ItemTipo itemTipo)
        {
            if (String.IsNullOrEmpty(token))
                SolicitarToken();

            string serializeObject = JsonHelper.SerializeObject(item);
            Comunicacao comunicacao = new Comunicacao(baseUrl, urlApi, "");

            ParameterHeader parameterHeader = new ParameterHeader();

            bool encontrado = false;
            bool reenviar;
            int nroTentativa = 0;
            do
            {
                nroTentativa++;
                bool pausar = false;
                parameterHeader.Name = "Authorization";
                parameterHeader.Value = "Bearer " + token;

                comunicacao = comunicacao.asParameterHeader(parameterHeader);
                string response = String.Empty;

                try
                {
                    response = comunicacao.PostJsonAsync(serializeObject);
                    ItemResponse itemResponse = JsonHelper.DeserializeObject<ItemResponse>(response);

                    if (itemResponse.statusCode == 401 && itemResponse.message.ToLower().Contains("expired token"))
                        SolicitarToken();
                    else
                        encontrado = true;
                }
                catch (Exception er)
                {
                    ItemResponse item401 = new ItemResponse();
                    try
                    {
                        item401 = JsonHelper.DeserializeObject<ItemResponse>(er.Message);
                    }
                    catch (Exception)
                    {
                        pausar = true;
                        if(nroTentativa == 5)
                        {
                            throw new Exception("A conexão foi interrompida enquanto os dados estavam sendo enviados. Aguarde alguns instantes e tente novamente!");
                        }
                    }

                    if (!pausar)
                    {
                        if (item401.statusCode == 401 && item401.message.ToLower().Contains("expired token"))
                            SolicitarToken();
                        else
                            encontrado = true;
                    }
                }
                reenviar = (!(encontrado || nroTentativa > 1) || pausar && !(nroTentativa > 4));
            } while (reenviar);


        }

        /// <summary>
        /// Loads orders and returns those whose idStatus is in CodStatus, mapped onto
        /// Entidades.Pedido. With idOrdem 0 it reads the full list at /ordens; with any other
        /// value, negative included, it reads /ordem/{idOrdem}, whose reply is a single object. For
        /// a single order, statusPedido carries that order's idStatus as text even when the filter
        /// drops it and the returned list is empty. An empty CodStatus yields an empty list.
        /// </summary>
        public List<Entidades.Pedido> RetornaPedidos(List<int> CodStatus, out string statusPedido, int idOrdem = 0)
        {
            List<Entidades.Pedido> pedidos = new List<Entidades.Pedido>();
            List<Model.Pedido> listaPedidos = new List<Model.Pedido> { };
            Model.Pedido pedido = new Model.Pedido();

            try
            {
                string response;
                // Path and reply shape both depend on idOrdem: 0 asks for the array of all orders,
                // while 57, for example, asks /ordem/57 for one order object.
                if (idOrdem == 0)
                {
                    response = new Comunicacao(baseUrl, "/ordens", "").asAuthenticationHeaderValue("Basic", credencialBasic).GetAsync();
                }
                else
                {
                    response = new Comunicacao(baseUrl, "/ordem/" + idOrdem, "").asAuthenticationHeaderValue("Basic", credencialBasic).GetAsync();
                }

                // A single order is wrapped in a one-element list, so the filter and mapping below
                // handle both cases the same way.
                if (idOrdem == 0)
                {
                    listaPedidos = JsonHelper.DeserializeObject<List<Model.Pedido>>(response);
                }
                else
                {
                    pedido = JsonHelper.DeserializeObject<Model.Pedido>(response);
                    listaPedidos.Add(pedido);
                }

                statusPedido = pedido.idStatus.ToString();
                // Each kept order becomes a new Entidades.Pedido, and orders keep the order of the
                // reply. CodAurynClientes and IdUsuario both receive idUsuario, and only id and
                // type of each item are copied. Pagamento gets the installment count appended when
                // parcelas is above zero: pagamento "Cartão" with parcelas 3 gives "Cartão|
                // Parcelas: 3", and with parcelas 0 it stays "Cartão".
                pedidos = listaPedidos.Where(os => CodStatus.Contains(os.idStatus)).Select(os => new Entidades.Pedido
                {
                    CodPedido = os.id,
                    IdUsuario = os.idUsuario,
                    CodAurynClientes = os.idUsuario,
                    IdParceiroAuryn = os.idParceiro,
                    NomeParceiroAuryn = os.nomeParceiro,
                    TabelaDePreco = os.tabelaDePreco,
                    DataCriacao = os.criacao,
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(os.valorTotal),
                    listaPedidoItens = os.itens.Select(it => new Entidades.PedidoItem
                    {
                        CodProduto = it.id,
                        TipoProduto = it.type,
                    }).ToList(),
                    Pagamento = os.parcelas > 0 ? os.pagamento + "| Parcelas: " + os.parcelas : os.pagamento
                }).ToList();

            }
            catch (System.Net.WebException ex)
            {
                // The new WebException keeps neither the status, the response nor the original
                // exception, so the body text is all the caller receives. Without a response, as
                // when the host cannot be reached, the original message is kept.
                string messagemErro = ex.Message;
                // Pega a resposta HTTP para ter mais informações sobre o erro. 
                if (ex.Response != null)
                {
                    // Disposing the reader also closes the response stream.
                    using (StreamReader sr = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        messagemErro = sr.ReadToEnd();
                    }
                }
                // Thrown from inside a catch, so the sibling catch (Exception) below does not see
                // it and it leaves the method as is.
                throw new System.Net.WebException(messagemErro);
            }
            catch (Exception ex)
            {
                // Everything else, such as a deserialization failure or a NullReferenceException
                // during mapping, is rethrown with the same message and the original kept as
                // InnerException.
                throw new Exception(ex.Message, ex);
            }
            return pedidos;
        }

        private enum ItemTipo
        {
            [Description("Cliente")]
            Cliente = 1,

            [Description("Produto")]
            Produto = 2,

            [Description("Pedido")]
            Pedido = 3
        }

        #region Clientes

        /// <summary>
        /// Reads one customer from /usuarios/{codCliente} and copies identity, contact and address
        /// fields onto a new Entidades.Cliente. The address is written into cliente.Endereco, which
        /// this method does not create, so the entity has to provide it.
        /// </summary>
        public Entidades.Cliente RetornaCliente(int codCliente)
        {
            Entidades.Cliente cliente = new Entidades.Cliente();

            try
            {
                Model.Cliente clientemodel;
                string response = new Comunicacao(baseUrl, "/usuarios/" + codCliente, "").asAuthenticationHeaderValue("Basic", credencialBasic).GetAsync();

                clientemodel = JsonHelper.DeserializeObject<Model.Cliente>(response);

                // telefone2 and idVendedor of the model are not carried over.
                cliente.CodClienteAuryn = clientemodel.id;
                cliente.Descricao = clientemodel.nome;
                cliente.CNPJ = clientemodel.cnpj;
                cliente.CPF = clientemodel.cpf;
                cliente.DataCriacao = clientemodel.criacao;
                cliente.Email = clientemodel.email;
                cliente.Telefone1 = clientemodel.telefone1;
                // A reply whose endereco is null makes these lines throw, and the call fails with
                // the rewrapped exception instead of returning a partial customer.
                cliente.Endereco.Bairro = clientemodel.endereco.bairro;
                cliente.Endereco.CEP = clientemodel.endereco.cep;
                cliente.Endereco.Cidade = clientemodel.endereco.cidade;
                cliente.Endereco.Complemento = clientemodel.endereco.complemento;
                cliente.Endereco.Estado = clientemodel.endereco.estado;
                cliente.Endereco.Numero = clientemodel.endereco.numero;
                cliente.Endereco.Rua = clientemodel.endereco.rua;
            }
            catch (System.Net.WebException ex)
            {
                // Same error-body handling as in RetornaPedidos.
                string messagemErro = ex.Message;
                // Pega a resposta HTTP para ter mais informações sobre o erro. 
                if (ex.Response != null)
                {
                    using (StreamReader sr = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        messagemErro = sr.ReadToEnd();
                    }
                }
                throw new System.Net.WebException(messagemErro);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return cliente;
        }

        #endregion Clientes

        #region Produtos

        /// <summary>
        /// Parses an /ordens/item/{codProduto} reply as a plain product. RetornaItemLivro parses
        /// the same path as a book and RetornaItemImpressao parses it as a print. Scalar fields are
        /// copied unchanged.
        /// </summary>
        public Entidades.Produto RetornaItemProduto(int codProduto)
        {
            Entidades.Produto produto = new Entidades.Produto();

            try
            {
                Model.Produto produtomodel;
                string response = new Comunicacao(baseUrl, "/ordens/item/" + codProduto, "").asAuthenticationHeaderValue("Basic", credencialBasic).GetAsync();

                produtomodel = JsonHelper.DeserializeObject<Model.Produto>(response);
                produto.idProjeto = produtomodel.idProjeto;
                produto.nomeProjeto = produtomodel.nomeProjeto;
                produto.idModelo = produtomodel.idModelo;
                produto.nomeModelo = produtomodel.nomeModelo;
                produto.observacoes = produtomodel.observacoes;
                produto.quantidade = produtomodel.quantidade;
                produto.tipo = produtomodel.tipo;
                produto.valorTotal = produtomodel.valorTotal;
                produto.sku = produtomodel.sku;

                // tamanho is optional in the reply; when it is absent, the entity's tamanho is
                // left as the entity built it.
                if (produtomodel.tamanho != null)
                {
                    produto.tamanho.id = produtomodel.tamanho.id;
                    produto.tamanho.nome = produtomodel.tamanho.nome;
                }

                // Each tipos entry becomes a new Entidades.Tipos with the same id and nome,
                // appended to produto.tipos; a null tipos list throws and fails the whole call.
                if (produtomodel.tipos.Count > 0)
                {
                    foreach (var x in produtomodel.tipos)
                    {
                        produto.tipos.Add(new Entidades.Tipos()
                        {
                            id = x.id,
                            nome = x.nome
                        });
                    }
                }
            }
            catch (System.Net.WebException ex)
            {
                // Same error-body handling as in RetornaPedidos.
                string messagemErro = ex.Message;
                // Pega a resposta HTTP para ter mais informações sobre o erro. 
                if (ex.Response != null)
                {
                    using (StreamReader sr = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        messagemErro = sr.ReadToEnd();
                    }
                }
                throw new System.Net.WebException(messagemErro);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return produto;
        }
        #endregion Produtos

        #region Livros

        /// <summary>
        /// Parses an /ordens/item/{codProduto} reply as a book. The raw reply is kept on the result
        /// and the top-level fields are copied. The cover, pages and case arrive as JSON text of
        /// their own, and each is parsed in a second step. A failure inside one of those three
        /// sections is absorbed there, so the book is still returned with that section partly
        /// filled or left as the entity built it. Failures before them, including the HTTP request,
        /// still end the call.
        /// </summary>
        public Entidades.ProdutoLivro RetornaItemLivro(int codProduto)
        {
            var produtolivro = new Entidades.ProdutoLivro();

            Model.ProdutoLivro produtomodel;

            Model.Capa capaModel = new Model.Capa();
            Model.Miolo mioloModel = new Model.Miolo();
            Model.Estojo estojoModel = new Model.Estojo();

            try
            {
                string response = new Comunicacao(baseUrl, "/ordens/item/" + codProduto, "").asAuthenticationHeaderValue("Basic", credencialBasic).GetAsync();
                // Stored before deserialization, so the raw text is on the result even when a
                // cover, pages or case section cannot be read.
                produtolivro.objetoProdutoLivro = response; 

                produtomodel = JsonHelper.DeserializeObject<Model.ProdutoLivro>(response);
                produtolivro.idProjeto = produtomodel.idProjeto;
                // Display name joins model and project: nomeModelo "Classic" and nomeProjeto
                // "Wedding" give "Classic - Wedding". A null part becomes empty text, giving " -
                // Wedding".
                produtolivro.nomeProjeto = produtomodel.nomeModelo + " - " + produtomodel.nomeProjeto;
                produtolivro.idModelo = produtomodel.idModelo;
                produtolivro.nomeModelo = produtomodel.nomeModelo;
                produtolivro.observacoes = produtomodel.observacoes;
                produtolivro.quantidade = produtomodel.quantidade;
                produtolivro.tipo = produtomodel.tipo;
                produtolivro.descontos = produtomodel.descontos;
                produtolivro.valorTotal = produtomodel.valorTotal;

                // Same optional-size rule as in RetornaItemProduto.
                if (produtomodel.tamanho != null)
                { 
                    produtolivro.tamanho.id = produtomodel.tamanho.id;
                    produtolivro.tamanho.nome = produtomodel.tamanho.nome;
                }


                #region Capa
                // capa holds the cover as JSON text and is parsed into Model.Capa on its own. A
                // missing cover skips the section, and an unreadable one is absorbed by the catch
                // below.
                if (produtomodel.capa != null)
                {
                    try
                    {

                        capaModel = JsonHelper.DeserializeObject<Model.Capa>(produtomodel.capa);

                        Entidades.Capa capaEntidade = new Entidades.Capa();
                        Entidades.OpcionaisCapa opcionaisCapa = new Entidades.OpcionaisCapa();
                        Entidades.OpcionaisavancadoCapa opcionaisAvancadoExtra = new Entidades.OpcionaisavancadoCapa();
                        Entidades.SessoesdegravacaoCapa sessaoGravcaoCapaExtra = new Entidades.SessoesdegravacaoCapa();

                        // Written into the existing produtolivro.capa rather than a new object, so
                        // the entity must already hold one; otherwise the first assignment throws
                        // and the catch skips the rest of the cover.
                        produtolivro.capa.idCapa = capaModel.idCapa;
                        produtolivro.capa.nome = capaModel.nome;
                        produtolivro.capa.idCapaPorTamanho = capaModel.idCapaPorTamanho;
                        produtolivro.capa.valor = capaModel.valor;

                        // Options are copied only when the parsed cover has them; all eight values
                        // are taken over one to one.
                        if (capaModel.opcionais != null)
                        {

                            produtolivro.capa.opcionais.Acabamento = capaModel.opcionais.Acabamento;
                            produtolivro.capa.opcionais.Cantoneiras = capaModel.opcionais.Cantoneiras;
                            produtolivro.capa.opcionais.CapaAlmofadada = capaModel.opcionais.CapaAlmofadada;
                            produtolivro.capa.opcionais.GravaçãoaLasernaFrente = capaModel.opcionais.GravaçãoaLasernaFrente;
                            produtolivro.capa.opcionais.GravaçãoaLasernoVerso = capaModel.opcionais.GravaçãoaLasernoVerso;
                            produtolivro.capa.opcionais.JanelaAcrílica10x10cmcentralizada = capaModel.opcionais.JanelaAcrílica10x10cmcentralizada;
                            produtolivro.capa.opcionais.OpçãodeMadeiraparaacapa = capaModel.opcionais.OpçãodeMadeiraparaacapa;
                            produtolivro.capa.opcionais.RevestimentodoDorsoeContracapa = capaModel.opcionais.RevestimentodoDorsoeContracapa;

                        }

                        // Advanced options and engraving sessions are added to the returned
                        // book's cover. The same applies to the pages and case sections below.
                        if (capaModel.opcionaisAvancado.Count > 0)
                        {
                            foreach (var extra in capaModel.opcionaisAvancado)
                            {
                                // Each entry is a new entity object, so the result holds no model
                                // objects.
                                produtolivro.capa.opcionaisAvancado.Add(new Entidades.OpcionaisavancadoCapa()
                                {
                                    id = extra.id,
                                    nome = extra.nome,
                                    valor = extra.valor
                                });
                            }
                        }

                        if (capaModel.sessoesDeGravacao.Count > 0)
                        {
                            foreach (var sessao in capaModel.sessoesDeGravacao)
                            {
                                produtolivro.capa.sessoesDeGravacao.Add(new Entidades.SessoesdegravacaoCapa()
                                {
                                    nome = sessao.nome,
                                    texto = sessao.texto
                                });
                            }
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
                #endregion Capa

                #region Miolo
                // Pages section, with the same two-step parsing and local catch as the cover:
                // quantidadeDeLaminas and valor are copied, then the four page options when
                // present.
                if (produtomodel.miolo != null)
                {
                    try
                    { 
                        mioloModel = JsonHelper.DeserializeObject<Model.Miolo>(produtomodel.miolo);

                        Entidades.Miolo mioloEntidade = new Entidades.Miolo();
                        Entidades.OpcionaisMiolo opcionaisMiolo = new Entidades.OpcionaisMiolo();
                        Entidades.OpcionaisavancadoMiolo opcionaisAvancadoExtraMiolo = new Entidades.OpcionaisavancadoMiolo();
                        Entidades.SessoesdegravacaoMiolo sessaoGravcaoMioloExtra = new Entidades.SessoesdegravacaoMiolo();

                        produtolivro.miolo.quantidadeDeLaminas = mioloModel.quantidadeDeLaminas;
                        produtolivro.miolo.valor = mioloModel.valor;
                        if (mioloModel.opcionais != null)
                        {
                            produtolivro.miolo.opcionais.AcabamentoFolhasInternas = mioloModel.opcionais.AcabamentoFolhasInternas;
                            produtolivro.miolo.opcionais.CapaAlmofadada = mioloModel.opcionais.CapaAlmofadada;
                            produtolivro.miolo.opcionais.FolhadeRosto = mioloModel.opcionais.FolhadeRosto;
                            produtolivro.miolo.opcionais.Lateral = mioloModel.opcionais.Lateral;
                        }

                        if (mioloModel.opcionaisAvancado.Count > 0)
                        {
                            foreach (var extra in mioloModel.opcionaisAvancado)
                            {
                                produtolivro.miolo.opcionaisAvancado.Add(new Entidades.OpcionaisavancadoMiolo()
                                {
                                    id = extra.id,
                                    nome = extra.nome,
                                    valor = extra.valor

                                });
                            }
                        }

                        if (mioloModel.sessoesDeGravacao.Count > 0)
                        {
                            foreach (var sessao in mioloModel.sessoesDeGravacao)
                            {
                                produtolivro.miolo.sessoesDeGravacao.Add(new Entidades.SessoesdegravacaoMiolo()
                                {
                                    nome = sessao.nome,
                                    texto = sessao.texto
                                });
                            }
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
                #endregion Miolo

                #region Estojo
                // Case section, with the same two-step parsing and local catch as the cover. The
                // copy takes eight of the model's eleven options; GravaçãoaLasernaFrente,
                // GravaçãoaLaserFrenteeVerso and OpçãodeMadeira are not carried over.
                if (produtomodel.estojo != null)
                {
                    try
                    {
                        estojoModel = JsonHelper.DeserializeObject<Model.Estojo>(produtomodel.estojo);

                        Entidades.Estojo estojoEntidade = new Entidades.Estojo();
                        Entidades.OpcionaisEstojo opcionaisEstojo = new Entidades.OpcionaisEstojo();
                        Entidades.OpcionaisavancadoEstojo opcionaisAvancadoExtra = new Entidades.OpcionaisavancadoEstojo();
                        Entidades.SessoesdegravacaoEstojo sessaoGravcaoEstojoExtra = new Entidades.SessoesdegravacaoEstojo();

                        produtolivro.estojo.idEstojo = estojoModel.idEstojo;
                        produtolivro.estojo.nome = estojoModel.nome;
                        produtolivro.estojo.idEstojoPorTamanho = estojoModel.idEstojoPorTamanho;
                        produtolivro.estojo.valor = estojoModel.valor;

                        if (estojoModel.opcionais != null)
                        {
                            produtolivro.estojo.opcionais.Acabamento = estojoModel.opcionais.Acabamento;
                            produtolivro.estojo.opcionais.EncaixedePendrive = estojoModel.opcionais.EncaixedePendrive;
                            produtolivro.estojo.opcionais.EncaixedoSegundoÁlbum = estojoModel.opcionais.EncaixedoSegundoÁlbum;
                            produtolivro.estojo.opcionais.GravaçãoaLasernoVerso = estojoModel.opcionais.GravaçãoaLasernoVerso;
                            produtolivro.estojo.opcionais.NichosLaterais = estojoModel.opcionais.NichosLaterais;
                            produtolivro.estojo.opcionais.Osegundoálbumtem = estojoModel.opcionais.Osegundoálbumtem;
                            produtolivro.estojo.opcionais.Pezinho = estojoModel.opcionais.Pezinho;
                            produtolivro.estojo.opcionais.Revestimento = estojoModel.opcionais.Revestimento;
                        }

                        if (estojoModel.opcionaisAvancado.Count > 0)
                        {
                            foreach (var extra in estojoModel.opcionaisAvancado)
                            {
                                produtolivro.estojo.opcionaisAvancado.Add(new Entidades.OpcionaisavancadoEstojo()
                                {
                                    id = extra.id,
                                    nome = extra.nome,
                                    valor = extra.valor

                                });
                            }
                        }

                        if (estojoModel.sessoesDeGravacao.Count > 0)
                        {
                            foreach (var sessao in estojoModel.sessoesDeGravacao)
                            {
                                produtolivro.estojo.sessoesDeGravacao.Add(new Entidades.SessoesdegravacaoEstojo()
                                {
                                    nome = sessao.nome,
                                    texto = sessao.texto
                                });
                            }
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
                #endregion Estojo

            }
            catch (System.Net.WebException ex)
            {
                // Same error-body handling as in RetornaPedidos.
                string messagemErro = ex.Message;
                // Pega a resposta HTTP para ter mais informações sobre o erro. 
                if (ex.Response != null)
                {
                    using (StreamReader sr = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        messagemErro = sr.ReadToEnd();
                    }
                }
                throw new System.Net.WebException(messagemErro);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return produtolivro;
        }

        #endregion Livros

        #region Impressao

        /// <summary>
        /// Parses an /ordens/item/{codProduto} reply as a print item and copies its scalar fields
        /// and every image. Unlike the book sections, nothing here is caught locally, so a failure
        /// on any image fails the whole call.
        /// </summary>
        public Entidades.ProdutoImpressao RetornaItemImpressao(int codProduto)
        {
            Entidades.ProdutoImpressao produtoImpressao = new Entidades.ProdutoImpressao();

            try
            {
                Model.ProdutoImpressao produtomodel;
                string response = new Comunicacao(baseUrl, "/ordens/item/" + codProduto, "").asAuthenticationHeaderValue("Basic", credencialBasic).GetAsync();

                produtomodel = JsonHelper.DeserializeObject<Model.ProdutoImpressao>(response);
                produtoImpressao.idProjeto = produtomodel.idProjeto;
                produtoImpressao.tipo = produtomodel.tipo;
                produtoImpressao.dispositivo = produtomodel.dispositivo;
                produtoImpressao.modulo = produtomodel.modulo;
                produtoImpressao.descontos = produtomodel.descontos;
                produtoImpressao.valorTotal = produtomodel.valorTotal;
                produtoImpressao.observacoes = produtomodel.observacoes;

                // Each image gets new size, paper type and paper subtype objects. An image whose
                // tamanho, tipoPapel or subtipoPapel is null throws here, and the call ends with
                // the rewrapped exception rather than a partial result.
                if (produtomodel.imagens.Count > 0)
                {
                    foreach (var imagem in produtomodel.imagens)
                    {
                        produtoImpressao.imagens.Add(new Entidades.Imagens()
                        {
                            tamanho = new Entidades.Tamanho()
                            {
                                id = imagem.tamanho.id,
                                nome = imagem.tamanho.nome,
                            },
                            quantidade = imagem.quantidade,
                            temBorda = imagem.temBorda,
                            tipoPapel = new Entidades.TipoPapel()
                            {
                                id = imagem.tipoPapel.id,
                                nome = imagem.tipoPapel.nome
                            },
                            subtipoPapel = new Entidades.SubtipoPapel()
                            {
                                id = imagem.subtipoPapel.id,
                                nome = imagem.subtipoPapel.nome
                            }
                        });
                    }
                }
            }
            catch (System.Net.WebException ex)
            {
                // Same error-body handling as in RetornaPedidos.
                string messagemErro = ex.Message;
                // Pega a resposta HTTP para ter mais informações sobre o erro. 
                if (ex.Response != null)
                {
                    using (StreamReader sr = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        messagemErro = sr.ReadToEnd();
                    }
                }
                throw new System.Net.WebException(messagemErro);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return produtoImpressao;
        }
        #endregion Impressao
    }
}
