using System;
using System.Collections.Generic;
using System.IO;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System.Net;
using System.Linq;
using Evvavex.Util;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Metodos
{
    /// <summary>
    /// Classe de produtos no MagaZord, com podem ser: Produtos Pai, sem grades e Variantes (Produtos da grade)
    /// </summary>
    internal class Produto
    {
        private string urlComunicacao;
        private string token;
        private List<ParameterHeader> listaParameterHeader;
        private ECommerceConfiguracao _eCommerceConfiguracao;

        public Produto(string urlComunicacao, string token, ECommerceConfiguracao eCommerceConfiguracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.token = token;
            _eCommerceConfiguracao = eCommerceConfiguracao;
            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader { Name = "Authorization", Value = "Basic " + token });
        }

        /// <summary>
        /// Método que chama Incluir ou Alterar, dependendo se é primeiro envio ou atualização de um produto
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                // A product without an integration code is new and goes to Post; one with a code
                // is updated with Put. When Excluir is set, the exclusion branch wins whatever the
                // code is.
                if (string.IsNullOrEmpty(produto.CodigoProdutoIntegracao) && !produto.Excluir)
                    Post(produto);
                else if (!string.IsNullOrEmpty(produto.CodigoProdutoIntegracao) && !produto.Excluir)
                    Put(produto);
                else if (produto.Excluir)
                {
                    // Variants are handled before the product delete, so each variant marked
                    // Excluir is removed under the parent code while that code is still set.
                    new Variante(urlComunicacao, token, produto.CodigoProdutoIntegracao).Integrar(produto);
                    Delete(produto);
                }
            }
            catch (TokenException ex)
            {
                // Token failures are rethrown so the caller can stop the whole run. Any other
                // error is only stored in MensagemErro, and the loop moves on to the next product.
                throw new TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                produto.MensagemErro = ex.Message;
            }

            return produto;
        }

        /// <summary>
        /// Rota de Incluir/Post, reponsável pela inclusão do produto temporário. 
        /// Após ele ser incluído/alterado, é feita a importação de informações para realizar a publicação e ser ativado definitivamente.
        /// O status HTTP informará se ele foi incluso com sucesso (201) em caso de falha o status será 4xx e uma mensagem informando a causa do erro.
        /// ATENÇÃO: No Campo data e obrigatorio o envio por isso iremos passar data atual.
        /// </summary>
        public void Post(Entidades.Produto produto)
        {
            // Brand and unit are checked before any request is built, so a product missing either
            // never reaches the platform.
            if(produto.CodigoMarcaMagaZord == 0) throw new Exception("Marca do produto no MagaZord não informada");
            if(string.IsNullOrEmpty(produto.SiglaUnidadeMedida)) throw new Exception("Unidade de medida não informada no cadastro do produto");

            Model.Product p = new Model.Product
            {
                marca = produto.CodigoMarcaMagaZord,

                unidadeMedida = produto.SiglaUnidadeMedida,

                categorias = produto.CodigoCategoriasIntegracao.Split(',').Select(x => ConversorHelper.Int(x)).ToList()
            };

            List<int> listacategorias = p.categorias;

            foreach (int cateogoria in listacategorias)
            {
                // Any category that converts to 0 rejects the whole product, and the next sync
                // sees the field empty.
                if (cateogoria == 0)
                {
                    // Reseta a propriedade, pois ela está sendo utilizada para verificar se a categoria foi mandada para o MagaZord
                    produto.CodigoCategoriasIntegracao = "";
                    throw new Exception("Categoria informada é inválida");
                }
            }

            // These fields are always sent as empty strings.
            p.modelo = "";

            p.acompanha = "";
            p.palavraChave = "";

            // When sending is off, an empty NCM is posted. Put keeps the remote value instead.
            if (_eCommerceConfiguracao.EnviarNCMProduto) p.ncm = produto.NCM ?? ""; else p.ncm = "";

            if (_eCommerceConfiguracao.EnviarCESTProduto) p.cest = produto.CEST ?? ""; else p.cest = "";

            //Dados da produtoLoja
            p.produtoLoja.Add(new ProdutoLoja()
            {
                loja = 1,
                titulo = produto.Nome,
                tituloComplemento = "",
                descricao = produto.Texto,
                descricaoResumida = produto.Referencia == null ? "" : produto.Referencia,
            });

            // The platform requires a launch date on creation, so the current time is used. The
            // format is local time with a literal Z suffix.
            p.dataLancamento = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ssZ");
            // Derivation type 3 is the same value that Variante.Post uses for its single "Único"
            // derivation.
            p.derivacoes.Add(3);
            // The platform code is the local code with a "P" suffix. For example, Cod 150 becomes
            // "150P".
            p.codigo = string.Format("{0}P", produto.Cod);
            p.nome = produto.Nome;
            p.ativo = produto.Ativo;
            p.peso = produto.Peso;
            p.altura = produto.Altura;
            p.largura = produto.Largura;
            p.comprimento = produto.Comprimento;
            try
            {
                string json = p.SerializeObject();

                // Força o Tls1.2
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                string retorno = new Comunicacao(urlComunicacao, "/api/v2/site/produto", "").asParameterHeader(listaParameterHeader).PostJsonAsync(json);

                // The integration code is recorded only after the POST returns without throwing,
                // and it comes from the code that was sent, not from the response.
                produto.CodigoProdutoIntegracao = p.codigo;

            }
            catch (WebException ex)
            {
                string respostaException = ex.Message;
                // When the server answered with an error body, that body replaces the exception
                // message so TrataErro sees the platform's own reason.
                if(ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        respostaException = stream.ReadToEnd();
                    }
                }

                MagaZordHelper.TrataErro(respostaException);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }
        }

        /// <summary>
        /// Rota de Alterar/Put, reponsável pela inclusão do produto temporário. 
        /// Após ele ser incluído/alterado, é feita a importação de informações para realizar a publicação e ser ativado definitivamente.
        /// O status HTTP informará se ele foi incluso com sucesso (201) em caso de falha o status será 4xx e uma mensagem informando a causa do erro.
        /// ATENÇÃO: No Campo data e obrigatorio o envio por isso iremos passar data atual que é obtida pelo get do PRODUTO acima.
        /// </summary>
        public void Put(Entidades.Produto produto)
        {
            if (produto.CodigoMarcaMagaZord == 0) throw new Exception("Marca do produto no MagaZord não informada");
            if (string.IsNullOrEmpty(produto.SiglaUnidadeMedida)) throw new Exception("Unidade de medida não informada no cadastro do produto");

            Model.Product p = new Model.Product
            {
                marca = produto.CodigoMarcaMagaZord,

                unidadeMedida = produto.SiglaUnidadeMedida,
                categorias = produto.CodigoCategoriasIntegracao.Split(',').Select(x => ConversorHelper.Int(x)).ToList()
            };


            List<int> listacategorias = p.categorias;

            foreach (int cateogoria in listacategorias)
            {
                if (cateogoria == 0)
                {
                    // Reseta a propriedade, pois ela está sendo utilizada para verificar se a categoria foi mandada para o MagaZord
                    produto.CodigoCategoriasIntegracao = "";
                    throw new Exception("Categoria informada é inválida");
                }
            }

            // Put addresses the product by its stored integration code, so the code never changes
            // here.
            p.codigo = produto.CodigoProdutoIntegracao;
            p.nome = produto.Nome;
            p.ativo = produto.Ativo;
            p.peso = produto.Peso;
            p.altura = produto.Altura;
            p.largura = produto.Largura;
            p.comprimento = produto.Comprimento;

            //Dados da produtoLoja
            p.produtoLoja.Add(new ProdutoLoja()
            {
                loja = 1,
                titulo = produto.Nome,
                tituloComplemento = "",
                descricao = produto.Texto,
                descricaoResumida = produto.Referencia == null ? "" : produto.Referencia,
            });

            // Força o Tls1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;


            //Consulta produto
            ProductList productListObter = new ProductList();

            // The current product is read first because the launch date and, when sending is off,
            // NCM and CEST must be echoed back unchanged.
            string retornoObtem = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + produto.CodigoProdutoIntegracao, "").asParameterHeader(listaParameterHeader).GetAsync();

            // This GET and deserialization sit outside the try block, so their failures go
            // straight to the caller's catch in Integrar.
            productListObter = retornoObtem.DeserializeObject<ProductList>();

            p.dataLancamento = productListObter.data.dataLancamento;
            // derivacoes is set to null and the null is dropped by NullValueHandling.Ignore, so
            // the existing derivations are not overwritten.
            p.derivacoes = null;

            if (_eCommerceConfiguracao.EnviarNCMProduto) p.ncm = produto.NCM ?? ""; else p.ncm = productListObter.data.ncm;

            if (_eCommerceConfiguracao.EnviarCESTProduto) p.cest = produto.CEST ?? ""; else p.cest = productListObter.data.cest;

            try
            {
                string json = p.SerializeObject(NullValueHandling.Ignore);

                string retorno = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + produto.CodigoProdutoIntegracao, "").asParameterHeader(listaParameterHeader).PutJsonAsync(json);

                produto.CodigoProdutoIntegracao = p.codigo;
            }
            catch (WebException ex)
            {
                string respostaException = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        respostaException = stream.ReadToEnd();
                    }
                }

                MagaZordHelper.TrataErro(respostaException);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }
        }
        
        /// <summary>
        /// Rota de Excluir
        /// </summary>
        public void Delete(Entidades.Produto produto)
        {
            try
            {
                // Força o Tls1.2
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string retorno = string.Empty;
                // The remote DELETE is sent only when this flag is set. Either way, the local code
                // is cleared and the item is marked "EXCLUIR".
                if (produto.ExcluirProdutoComMultiplasAssociacoes)
                    retorno = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + produto.CodigoProdutoIntegracao, "").asParameterHeader(listaParameterHeader).DeleteAsync();

                produto.CodigoProdutoIntegracao = string.Empty;
                // "EXCLUIR" in MensagemErro serves as a deletion marker, not as an error text.
                produto.MensagemErro = "EXCLUIR";
            }
            catch (WebException ex)
            {
                string respostaException = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        respostaException = stream.ReadToEnd();
                    }
                }

                MagaZordHelper.TrataErro(respostaException);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }
        }
    }
}
