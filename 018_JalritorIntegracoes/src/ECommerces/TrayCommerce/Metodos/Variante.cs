/*
 * Sends a product's variants to the store API, choosing per variant between creating, updating and
 * deleting it. Integrar runs through produto.Variantes and calls Post, Put or Delete. It records
 * each result on the variant itself: the returned id in CodigoVarianteIntegracao, and status or
 * error text in MensagemErro. All three calls share the base URL, the product_id and the
 * access_token dictionary given to the constructor. Post and Put build the same Variant body,
 * using PreencheValores for the values the configuration allows.
 */
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Metodos
{
    internal class Variante
    {
        private string urlComunicacao;
        private string product_id;
        /// <summary>
        /// Query parameters sent with every GET, POST, PUT and DELETE; holds only the access_token
        /// set in the constructor.
        /// </summary>
        Dictionary<string, object> dictionary;
        private Entidades.ECommerceConfiguracao eCommerceConfiguracao;
        public Variante(string urlComunicacao, string token, string product_id, Entidades.ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.product_id = product_id;
            this.dictionary = new Dictionary<string, object>();
            this.dictionary.Add("access_token", token);
            this.eCommerceConfiguracao = configuracao;
        }
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            // Each variant is handled on its own, so one failure does not stop the rest of the
            // loop.
            foreach (Jalritor.Integracoes.ECommerces.Entidades.ProdutoVariante variante in produto.Variantes)
            {
                try
                {
                    // The choice turns on the integer conversion of CodigoVarianteIntegracao. Zero
                    // means create, positive means update, and positive with Excluir means delete.
                    // A variant with code 0 and Excluir set matches no branch and is left
                    // untouched.
                    if (Evvavex.Util.ConversorHelper.Int(variante.CodigoVarianteIntegracao) == 0
                        && !variante.Excluir)
                        Post(variante);
                    else if (Evvavex.Util.ConversorHelper.Int(variante.CodigoVarianteIntegracao) > 0
                        && !variante.Excluir)
                        Put(variante);
                    else if (Evvavex.Util.ConversorHelper.Int(variante.CodigoVarianteIntegracao) > 0
                        && variante.Excluir)
                        Delete(variante);
                }
                catch (Excecao.TokenException tex)
                { throw new Excecao.TokenException(tex.Message, tex); }
                catch (Exception ex)
                {
                    // Any other error, including the validation throws in Post and Put, becomes
                    // the variant's message, and the loop moves on.
                    variante.MensagemErro = ex.Message;
                }
            }

            return produto;
        }
        private void Post(Entidades.ProdutoVariante variante)
        {
            Model.Variant post = new Model.Variant();
            Model.Response response = new Model.Response();
            post.product_id = this.product_id;
            // Two type/value pairs are sent only in double-variation mode with both Linha and
            // Coluna filled. Otherwise the variant goes as one pair.
            if (this.eCommerceConfiguracao.TipoCadastroVariacaoProdutoTrayCommerce == Entidades.TipoCadastroVariacaoProdutoTrayCommerce.VariacaoDupla 
                && (!string.IsNullOrEmpty(variante.Linha) 
                && !string.IsNullOrEmpty(variante.Coluna)))
            {
                if (string.IsNullOrEmpty(variante.DescricaoLinhaGrade))
                {
                    // These throws sit outside the try below, so they reach Integrar directly and
                    // end up in MensagemErro.
                    throw new Exception("É necessário informar a Descrição da Linha da Grade quando utilizada Variação Dupla!");
                }
                if (string.IsNullOrEmpty(variante.DescricaoColunaGrade))
                {
                    throw new Exception("É necessário informar a Descrição da Coluna da Grade quando utilizada Variação Dupla!");
                }
                post.type_1 = variante.DescricaoLinhaGrade;
                post.value_1 = variante.Linha;
                post.type_2 = variante.DescricaoColunaGrade;
                post.value_2 = variante.Coluna;
            }
            else
            {
                post.type_1 = variante.DescricaoGrade;
                // Single-pair value joins row and column with a dash: Linha "P", Coluna "Azul"
                // gives "P-Azul". An empty Coluna gives just "P".
                post.value_1 = variante.Linha + (string.IsNullOrEmpty(variante.Coluna) ? "" : "-" + variante.Coluna);
            }
            PreencheValores(post, variante);
            try
            {
                var json = Evvavex.Serialization.Json.JsonHelper.SerializeObject(post);
                Comunicacao comunicacao = new Comunicacao(this.urlComunicacao, "/variants/", "");
                var result = comunicacao.PostJsonAsync(json, this.dictionary);
                response = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Model.Response>(result);
                // Create counts as successful only on code 201. The new id returned is stored so
                // later runs take the Put path.
                if (response.code == 201)
                {
                    variante.CodigoVarianteIntegracao = response.id;
                }
                else
                {
                    throw new Exception(response.code.ToString() + " " + response.message);
                }
            }
            catch (System.Net.WebException ex)
            {
                string erro = ex.Message;
                // When the server answered with an error status, its response body replaces the
                // exception message as the error text.
                if (ex.Response != null)
                {
                    using (var er = new System.IO.StreamReader(ex.Response.GetResponseStream()))
                    {
                        erro = er.ReadToEnd();
                    }
                }
                TrayCommerceHelper.TrataErro(erro);
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
            }
        }

        /// <summary>
        /// Price, stock, weight and dimensions, each sent only when its Enviar* setting is on.
        /// </summary>
        private void PreencheValores(Model.Variant post, Entidades.ProdutoVariante variante)
        {
            if (this.eCommerceConfiguracao.EnviarPrecoProduto)
            {
                post.price = variante.Preco;
                // Promotional fields, with dates in yyyy-MM-dd format taken from the
                // configuration, are set only for a positive promotional price.
                if (variante.PrecoPromocao > 0)
                {
                    post.promotional_price = variante.PrecoPromocao;
                    post.start_promotion = this.eCommerceConfiguracao.DataInicioPromocaoTrayCommerce.ToString("yyyy-MM-dd");
                    post.end_promotion = this.eCommerceConfiguracao.DataFimPromocaoTrayCommerce.ToString("yyyy-MM-dd");
                }
            }
            if (this.eCommerceConfiguracao.EnviarEstoqueProduto)
                post.stock = Evvavex.Util.ConversorHelper.Int(variante.QuantidadeEstoque).ToString();
            if (this.eCommerceConfiguracao.EnviarPesoProduto)
                post.weight = Evvavex.Util.ConversorHelper.Int(variante.Peso * 1000).ToString();
            if (this.eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                post.length = variante.Comprimento.ToString();
                post.width = variante.Largura.ToString();
                post.height = variante.Altura.ToString();
            }
        }

        private void Put(Entidades.ProdutoVariante variante)
        {
            Model.Variant post = new Model.Variant();
            Model.Response response = new Model.Response();
            post.product_id = this.product_id;
            if(this.eCommerceConfiguracao.TipoCadastroVariacaoProdutoTrayCommerce == Entidades.TipoCadastroVariacaoProdutoTrayCommerce.VariacaoDupla
                && (!string.IsNullOrEmpty(variante.Linha)
                && !string.IsNullOrEmpty(variante.Coluna)))
            {
                if (string.IsNullOrEmpty(variante.DescricaoLinhaGrade))
                {
                    throw new Exception("É necessário informar a Descrição da Linha da Grade quando utilizada Variação Dupla!");
                }
                if (string.IsNullOrEmpty(variante.DescricaoColunaGrade))
                {
                    throw new Exception("É necessário informar a Descrição da Coluna da Grade quando utilizada Variação Dupla!");
                }
                post.type_1 = variante.DescricaoLinhaGrade;
                post.value_1 = variante.Linha;
                post.type_2 = variante.DescricaoColunaGrade;
                post.value_2 = variante.Coluna;
            }
            else
            {
                // With no DescricaoGrade, the current variant is read back from the API so its
                // existing type/value pairs are sent unchanged.
                if (string.IsNullOrWhiteSpace(variante.DescricaoGrade))
                {
                    Comunicacao comunicacaoGetVariant = new Comunicacao(this.urlComunicacao, $"/products/variants/{variante.CodigoVarianteIntegracao}", "");
                    var resultGetVariant = comunicacaoGetVariant.GetAsync(this.dictionary);
                    VariantResponse variantResponse = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<VariantResponse>(resultGetVariant);
                    // Null-conditional access makes a missing response, Variant or Sku list fall
                    // to default. So do zero or more than two Sku entries, which send empty type_1
                    // and value_1.
                    switch (variantResponse?.Variant?.Sku?.Count)
                    {
                        case 1:
                            post.type_1 = variantResponse.Variant.Sku[0].type;
                            post.value_1 = variantResponse.Variant.Sku[0].value;
                            break;
                        case 2:
                            post.type_1 = variantResponse.Variant.Sku[0].type;
                            post.value_1 = variantResponse.Variant.Sku[0].value;
                            post.type_2 = variantResponse.Variant.Sku[1].type;
                            post.value_2 = variantResponse.Variant.Sku[1].value;
                            break;
                        default:
                            post.type_1 = string.Empty;
                            post.value_1 = string.Empty;
                            break;
                    }                    
                }
                else
                {
                    post.type_1 = variante.DescricaoGrade;
                    post.value_1 = variante.Linha + (string.IsNullOrEmpty(variante.Coluna) ? "" : "-" + variante.Coluna);
                }
            }

            PreencheValores(post, variante);
            try
            {
                // price and promotional_price are always written, and stock, weight and sizes left
                // unset go as null, so what the Enviar* settings leave out is taken off the update.
                var variantJson = Newtonsoft.Json.Linq.JObject.FromObject(post);
                if (!this.eCommerceConfiguracao.EnviarPrecoProduto) { variantJson.Remove("price"); variantJson.Remove("promotional_price"); }
                foreach (var campo in new[] { "stock", "weight", "length", "width", "height" })
                    if (variantJson[campo].Type == Newtonsoft.Json.Linq.JTokenType.Null) variantJson.Remove(campo);
                var json = variantJson.ToString(Newtonsoft.Json.Formatting.None);
                Comunicacao comunicacao = new Comunicacao(this.urlComunicacao, "/variants/" + variante.CodigoVarianteIntegracao.ToString(), "");
                var result = comunicacao.PutJsonAsync(json, this.dictionary);
                response = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Model.Response>(result);
                // Update succeeds only on code 200; CodigoVarianteIntegracao is then overwritten
                // with the id in the response.
                if (response.code == 200)
                {
                    variante.CodigoVarianteIntegracao = response.id;
                }
                else
                {
                    throw new Exception(response.code.ToString() + " " + response.message);
                }
            }
            catch (System.Net.WebException ex)
            {
                string erro = ex.Message;
                if (ex.Response!= null)
                {
                    using (var er = new System.IO.StreamReader(ex.Response.GetResponseStream()))
                    {
                        erro = er.ReadToEnd();
                    }
                }
                TrayCommerceHelper.TrataErro(erro);
            }
            catch (Exception ex)
            {
                try
                {
                  // The exception message is parsed as an Erro JSON body. If the message is not
                  // such JSON, the parse fails and the bare catch below passes the original
                  // exception on.
                  Erro erro = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Erro>(ex.Message);

                    // An "Invalid parameter id." cause sets MensagemErro to "Excluir" and returns,
                    // so no error reaches Integrar for this variant.
                    if (erro.causes.ToString().Contains("Invalid parameter id."))
                    {
                        variante.MensagemErro = "Excluir";
                        return;
                    }
                    TrayCommerceHelper.TrataErro(ex);
                }
                catch
                {
                    TrayCommerceHelper.TrataErro(ex);
                }
                TrayCommerceHelper.TrataErro(ex);
            }
        }
        private void Delete(Entidades.ProdutoVariante variante)
        {
            Model.Response response = new Model.Response();
            try
            {
                Comunicacao comunicacao = new Comunicacao(this.urlComunicacao, "/variants/" + variante.CodigoVarianteIntegracao.ToString(), "");
                var result = comunicacao.DeleteAsync(this.dictionary);
                response = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Model.Response>(result);
                // On code 200 the integration id is cleared and MensagemErro set to "EXCLUIR". The
                // uppercase text differs from the "Excluir" set by the invalid-id branches.
                if (response.code == 200)
                {
                    variante.CodigoVarianteIntegracao = string.Empty;
                    variante.MensagemErro = "EXCLUIR";
                }
                else
                {
                    throw new Exception(response.code.ToString() + " " + response.message);
                }
            }
            catch (System.Net.WebException ex)
            {
                string erro = ex.Message;
                if (ex.Response != null)
                {
                    using (var er = new System.IO.StreamReader(ex.Response.GetResponseStream()))
                    {
                        erro = er.ReadToEnd();
                    }
                }

                TrayCommerceHelper.TrataErro(erro);
            }
            catch (Exception ex)
            {
                try
                {
                    Erro erro = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Erro>(ex.Message);

                    // Same handling as in Put: an invalid-id cause marks the variant "Excluir" and
                    // returns without an error.
                    if (erro.causes.ToString().Contains("Invalid parameter id."))
                    {
                        variante.MensagemErro = "Excluir";
                        return;
                    }
                    TrayCommerceHelper.TrataErro(ex);
                }
                catch
                {
                    TrayCommerceHelper.TrataErro(ex);
                }
                TrayCommerceHelper.TrataErro(ex);
            }
        }
    }
}
