/*
 * Synchronizes each variant of a product with the DoocaCommerce variations endpoint, separately
 * from the product body. Integrar decides per variant from its remote variation id, held as a
 * string, and its Excluir flag. No id creates the variant; an id updates it, or deletes it when
 * Excluir is set; a variant marked Excluir with no id is skipped. Post and Put send a
 * Model.Variation linked to the product id given to the constructor and store the id returned by
 * the API back on the variant. Per-variant errors go to its MensagemErro, while a TokenException
 * stops the loop and reaches the caller.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.DoocaCommerce.Model;
using Jalritor.Integracoes.ECommerces.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Metodos
{
    internal class Variante
    {

        private string urlComunicacao;
        /// <summary>
        /// One Authorization header, "Bearer " plus the token, attached to every request.
        /// </summary>
        private System.Collections.Generic.List<Util.API.Entidades.ParameterHeader> listaParameterHeader;
        private ECommerceConfiguracao eCommerceConfiguracao;
        /// <summary>
        /// Remote product id as text. ConversorHelper.Int turns it into product_id in each
        /// variation body.
        /// </summary>
        private string codProdutoIntegracao;
        public Variante(string urlComunicacao, string token, ECommerceConfiguracao configuracao, string codProdutoIntegracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.listaParameterHeader = new System.Collections.Generic.List<Util.API.Entidades.ParameterHeader>();
            this.listaParameterHeader.Add(new Util.API.Entidades.ParameterHeader { Name = "Authorization", Value = "Bearer " + token });
            this.eCommerceConfiguracao = configuracao;
            this.codProdutoIntegracao = codProdutoIntegracao;
        }
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (ProdutoVariante variante in produto.Variantes)
            {
                try
                {
                    if (string.IsNullOrEmpty(variante.CodigoVarianteIntegracao) && !variante.Excluir)
                        Post(variante);
                    else if (!string.IsNullOrEmpty(variante.CodigoVarianteIntegracao) && !variante.Excluir)
                        Put(variante);
                    else if (!string.IsNullOrEmpty(variante.CodigoVarianteIntegracao) && variante.Excluir)
                        Delete(variante);
                }
                catch (Excecao.TokenException ex)
                {
                    // Rethrown so the token failure ends the loop; variants after it are not
                    // processed.
                    throw new Excecao.TokenException(ex.Message, ex);
                }
                catch (System.Exception ex)
                {
                    // Any other error stays on this variant only, and the loop moves on to the
                    // next one.
                    variante.MensagemErro = ex.Message;
                }
            }

            return produto;
        }


        public void Post(Entidades.ProdutoVariante produtoVariante)
        {
            Model.Variation productoVariacao = new Model.Variation();
            productoVariacao.product_id = Evvavex.Util.ConversorHelper.Int(this.codProdutoIntegracao);
            // balance is set only when stock sending is on; otherwise it keeps whatever a new
            // Variation holds. Stock is floored first, so 3.6 units become "3".
            if (this.eCommerceConfiguracao.EnviarEstoqueProduto)
            {
                productoVariacao.balance = this.eCommerceConfiguracao.EnviarEstoqueProduto ? Evvavex.Util.ConversorHelper.Int(Math.Floor(produtoVariante.QuantidadeEstoque)).ToString() : null;
            }
            productoVariacao.sku = produtoVariante.Cod;
            productoVariacao.active = produtoVariante.Ativo;
            // The attribute value is sent only when positive; otherwise it is null.
            productoVariacao.attribute_value_id = produtoVariante.CodigoVariacaoIntegracao > 0 ? produtoVariante.CodigoVariacaoIntegracao.ToString() : null;

            Model.VariationResponse variacaoRetorno = new Model.VariationResponse();

            try
            {
                // Unlike Put, no null-handling option is passed to the serializer here.
                string json = JsonHelper.SerializeObject(productoVariacao);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Variations are created at the top-level variations/ path and are linked to the
                // product only through product_id in the body.
                string retorno = new Util.API.Comunicacao(urlComunicacao, "variations/", "").asParameterHeader(this.listaParameterHeader).PostJsonAsync(json, null);
                variacaoRetorno = JsonHelper.DeserializeObject<Model.VariationResponse>(retorno);
                // Storing the returned id makes a later Integrar send Put for this variant instead
                // of Post.
                produtoVariante.CodigoVarianteIntegracao = variacaoRetorno.id.ToString();
            }
            catch (WebException webEx)
            {
                string mensagemErroDoocaCommerce = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var stream = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        mensagemErroDoocaCommerce = stream.ReadToEnd();
                    }
                }

                // The message is the server's response body when one was returned, otherwise the
                // exception text.
                DoocaCommerceHelper.TrataErro(mensagemErroDoocaCommerce);
            }
            catch (System.Exception ex)
            {
                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        public void Put(Entidades.ProdutoVariante produtoVariante)
        {
            Model.Variation productoVariacao = new Model.Variation();
            productoVariacao.product_id = Evvavex.Util.ConversorHelper.Int(this.codProdutoIntegracao);
            if (this.eCommerceConfiguracao.EnviarEstoqueProduto)
            {
                productoVariacao.balance = this.eCommerceConfiguracao.EnviarEstoqueProduto ? Evvavex.Util.ConversorHelper.Int(Math.Floor(produtoVariante.QuantidadeEstoque)).ToString() : null;
            }
            productoVariacao.sku = produtoVariante.Cod;
            productoVariacao.active = produtoVariante.Ativo;
            productoVariacao.attribute_value_id = produtoVariante.CodigoVariacaoIntegracao > 0 ? produtoVariante.CodigoVariacaoIntegracao.ToString() : null;
            Model.VariationResponse variacaoRetorno = new Model.VariationResponse();
            try
            {
                // Nulls are ignored, so a missing attribute value or an unset balance is left out
                // of the update body.
                string json = JsonHelper.SerializeObject(productoVariacao, Newtonsoft.Json.NullValueHandling.Ignore);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Path is variations/{remote variation id}; for example, id "88" gives
                // variations/88.
                string retorno = new Util.API.Comunicacao(urlComunicacao, "variations/" + produtoVariante.CodigoVarianteIntegracao.ToString(), "").asParameterHeader(this.listaParameterHeader).PutJsonAsync(json, null);
                variacaoRetorno = JsonHelper.DeserializeObject<Model.VariationResponse>(retorno);
                produtoVariante.CodigoVarianteIntegracao = variacaoRetorno.id.ToString();
            }
            catch (WebException webEx)
            {
                string mensagemErroDoocaCommerce = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var stream = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        mensagemErroDoocaCommerce = stream.ReadToEnd();
                    }
                }

                DoocaCommerceHelper.TrataErro(mensagemErroDoocaCommerce);
            }
            catch (System.Exception ex)
            {
                try
                {
                    // If the exception message parses as a JSON error whose lowercased error field
                    // contains "register not found", the variant is marked "Excluir" and the
                    // method returns without calling TrataErro.
                    Model.Error erro = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                    if (erro.error.ToLower().Contains("register not found"))
                    {
                        produtoVariante.MensagemErro = "Excluir";
                        return;
                    }
                    else
                    {
                        DoocaCommerceHelper.TrataErro(ex);
                    }
                }
                catch
                {
                    // A message that is not such JSON goes to TrataErro as the original exception.
                    DoocaCommerceHelper.TrataErro(ex);
                }

                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        public void Delete(Entidades.ProdutoVariante produtoVariante)
        {
            try
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // DELETE on variations/{remote variation id}, with no body.
                string retorno = new Util.API.Comunicacao(urlComunicacao, "variations/" + produtoVariante.CodigoVarianteIntegracao.ToString(), "").asParameterHeader(this.listaParameterHeader).DeleteAsync();
                // The id is cleared and MensagemErro set to "EXCLUIR". With the id empty, a later
                // Integrar skips the variant if Excluir is still set, and posts it again if it is
                // not.
                produtoVariante.CodigoVarianteIntegracao = string.Empty;
                produtoVariante.MensagemErro = "EXCLUIR";
            }
            catch (WebException webEx)
            {
                string mensagemErroDoocaCommerce = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var stream = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        mensagemErroDoocaCommerce = stream.ReadToEnd();
                    }
                }

                DoocaCommerceHelper.TrataErro(mensagemErroDoocaCommerce);
            }
            catch (System.Exception ex)
            {
                try
                {
                    Model.Error erro = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                    // Same not-found handling as Put: the variant is marked "Excluir" and no error
                    // is reported.
                    if (erro.error.ToLower().Contains("register not found"))
                    {
                        produtoVariante.MensagemErro = "Excluir";
                        return;
                    }
                    else
                    {
                        DoocaCommerceHelper.TrataErro(ex);
                    }
                }
                catch
                {
                    DoocaCommerceHelper.TrataErro(ex);
                }

                DoocaCommerceHelper.TrataErro(ex);
            }
        }
    }
}
