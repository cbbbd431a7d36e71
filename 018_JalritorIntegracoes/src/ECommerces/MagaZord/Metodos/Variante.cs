/*
 * Synchronizes each variant of a product with the store's derivation routes under
 * /api/v2/site/produto/{code}/derivacao. Integrar walks produto.Variantes and picks Post, Put or
 * Delete, depending on whether the variant already has a remote code and whether it is marked
 * Excluir. Each route builds its own Comunicacao with the Basic authorization header made once in
 * the constructor and with the product code this instance was given. Results come back as changes
 * to the variants themselves: either the remote code or an error text in MensagemErro.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Metodos
{
    /// <summary>
    ///  No MagaZord as grades são denominados de Derivação. Então toda a integração de variantes é chamada derivações
    /// </summary>
    internal class Variante
    {
        private string urlComunicacao;
        private List<ParameterHeader> listaParameterHeader;
        /// <summary>
        /// Remote code of the parent product; every route is addressed under it.
        /// </summary>
        private string codProdutoIntegracao;

        /// <summary>
        /// token is used only to build the Basic authorization header, which every request of this
        /// instance reuses.
        /// </summary>
        public Variante(string urlComunicacao, string token, string codProdutoIntegracao)
        {
            this.urlComunicacao = urlComunicacao;
            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader { Name = "Authorization", Value = "Basic " + token });

            this.codProdutoIntegracao = codProdutoIntegracao;
        }

        /// <summary>
        /// Define se o produto é novo, se já existe no MagaZord ou se é um produto para excluir.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (ProdutoVariante produtoVariante in produto.Variantes)
            {
                try
                {
                    // A variant marked Excluir that has no remote code matches no branch and is
                    // left unchanged, since there is nothing remote to delete.
                    if (string.IsNullOrEmpty(produtoVariante.CodigoVarianteIntegracao) && !produtoVariante.Excluir)
                        Post(produtoVariante);
                    else if (!string.IsNullOrEmpty(produtoVariante.CodigoVarianteIntegracao) && !produtoVariante.Excluir)
                        Put(produtoVariante);
                    else if (!string.IsNullOrEmpty(produtoVariante.CodigoVarianteIntegracao) && produtoVariante.Excluir)
                        Delete(produtoVariante);
                }
                catch (TokenException ex)
                {
                    // A TokenException leaves the loop and stops the remaining variants; any other
                    // exception is kept on that variant and the loop goes on.
                    throw new TokenException(ex.Message, ex);
                }
                catch (Exception ex)
                {
                    produtoVariante.MensagemErro = ex.Message;
                }
            }

            return produto;
        }

        /// <summary>
        /// Rota de Incluir/Post, reponsável pela inclusão/alteração da derivação.
        /// Em falha será exibido erro.
        /// </summary>

        public void Post(ProdutoVariante produtoVariante)
        {
            // Post names the variant after the product through NomeProduto, while Put builds the
            // name from the grid line and column.
            Variant v = new Variant
            {
                codigo = produtoVariante.Cod,
                nome = produtoVariante.NomeProduto,                
            };

            // Produto.Post adds derivation 3 to the parent product, so each new variant uses that
            // same derivation id, always with the value "Único".
            v.derivacoes.Add(new Derivacao() { derivacao = 3, valor = "Único"});

            v.lojas.Add(1); // o ID da loja da Integração

            v.ean = produtoVariante.CodigoBarra;
            try
            {
                // The TLS 1.2 setting below goes through ServicePointManager, so it applies to the
                // whole application domain and to connections opened later, not just this request.
                string json = v.SerializeObject();

                // Força o Tls1.2
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                string retorno = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + codProdutoIntegracao + "/derivacao", "").asParameterHeader(listaParameterHeader).PostJsonAsync(json);

                // The stored remote code is the local Cod that was just sent, not a value read
                // from the response; it is saved only when the POST did not throw.
                produtoVariante.CodigoVarianteIntegracao = v.codigo;
            }
            catch (WebException ex)
            {
                // When the server sent a reply, its response body replaces the exception message,
                // so MagaZordHelper.TrataErro receives the store's own error text.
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

        // Rota de Put, responsável pela alteração da derivação.
        // Se a alteração for efetuada com sucesso será retornado o status 201.
        // Em ocorrência de alguma falha o status será 4xx e uma mensagem informando à causa será informada.
        public void Put(ProdutoVariante produtoVariante)
        {
            Variant v = new Variant
            {
                codigo = produtoVariante.CodigoVarianteIntegracao
            };

            string nome = "";

            // A name is built only for grid-backed variants: Linha "Preto" and Coluna "M" give
            // "Preto / M", and a blank Coluna gives just "Preto".
            if (produtoVariante.CodProdutosGradeTipo > 0)
                nome = produtoVariante.Linha + (string.IsNullOrWhiteSpace(produtoVariante.Coluna) ? "" : " / " + produtoVariante.Coluna);

            v.nome = nome;

            v.lojas.Add(1); // o ID da loja da Integração

            v.ean = produtoVariante.CodigoBarra;

            //Consulta derivação
            // Força o Tls1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            VariantInfo variantObter = new VariantInfo();
            // The current derivation is read first because its derivation list, and its name when
            // needed, are sent back unchanged in the PUT.
            string retornoObtem = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + codProdutoIntegracao + "/derivacao/" + produtoVariante.CodigoVarianteIntegracao, "").asParameterHeader(listaParameterHeader).GetAsync();

            variantObter = retornoObtem.DeserializeObject<VariantInfo>();

            v.derivacoes = variantObter.data.derivacoes;

            // If the built name is empty, the variant keeps the name already stored remotely
            // instead of being blanked.
            if (v.nome == "" && !string.IsNullOrWhiteSpace(variantObter.data.nome)) v.nome = variantObter.data.nome;

            try
            {
                string json = v.SerializeObject();

                string retorno = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + codProdutoIntegracao + "/derivacao/" + produtoVariante.CodigoVarianteIntegracao, "").asParameterHeader(listaParameterHeader).PutJsonAsync(json);

                produtoVariante.CodigoVarianteIntegracao = v.codigo;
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

        // Rota de Delete, responsável pela exclusão da derivação.
        public void Delete(ProdutoVariante produtoVariante)
        {
            try
            {
                // Força o Tls1.2
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string retorno = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + codProdutoIntegracao + "/derivacao/" + produtoVariante.CodigoVarianteIntegracao, "").asParameterHeader(listaParameterHeader).DeleteAsync();

                // On success the remote code is cleared and MensagemErro is set to the marker
                // "EXCLUIR" instead of an error, the same marker Produto.Delete leaves on a
                // deleted product.
                produtoVariante.CodigoVarianteIntegracao = string.Empty;
                produtoVariante.MensagemErro = "EXCLUIR";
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
