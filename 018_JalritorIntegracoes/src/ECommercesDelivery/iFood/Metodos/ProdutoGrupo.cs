/*
 * Keeps local product groups in step with the merchant's iFood categories. Integrar chooses an
 * operation from CodigoProdutoGrupoIntegracao and Excluir. Post creates a category and records the
 * local Cod as the integration code, Put updates it, and Delete marks it with availability DELETED
 * through a PUT. Get lists the merchant's categories and maps the available ones back to local
 * data. All calls share one bearer header, and HTTP errors are reduced to a message, taken from
 * the response body when there is one, for iFoodHelper.TrataErro.
 */
using System;
using System.IO;
using System.Net;
using System.Linq;
using System.Collections.Generic;
using Jalritor.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    class ProdutoGrupo
    {
        private String urlComunicacao;
        private String merchantID;
        /// <summary>
        /// Built once in the constructor and attached to every request, so all four operations use
        /// the same token.
        /// </summary>
        private List<ParameterHeader> listaParameterHeader;        

        public ProdutoGrupo(String urlComunicacao, String merchantID, String token)
        {
            this.urlComunicacao = urlComunicacao;
            this.merchantID = merchantID;
            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader { Name = "authorization", Value = "Bearer " + token });            
        }

        /// <summary>
        /// Examples: code 0 with Excluir false goes to Post; code 12 with Excluir false goes to
        /// Put; Excluir true goes to Delete whatever the code. A negative code with Excluir false
        /// matches no branch, and nothing is sent.
        /// </summary>
        public void Integrar(ProdutoGrupoDelivery produtoGrupo)
        {
            try
            {
                if (produtoGrupo.Dados.CodigoProdutoGrupoIntegracao == 0 && !produtoGrupo.Dados.Excluir)
                    Post(produtoGrupo);
                else if (produtoGrupo.Dados.CodigoProdutoGrupoIntegracao > 0 && !produtoGrupo.Dados.Excluir)
                    Put(produtoGrupo);
                else if (produtoGrupo.Dados.Excluir)
                    Delete(produtoGrupo);
            }
            catch (TokenException ex)
            {
                // Post, Put and Delete do not catch TokenException, so it arrives here and is
                // rewrapped with the original as its inner exception.
                throw new TokenException(ex.Message, ex);
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrown with the message only; the original exception is not attached.
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        private void Post(ProdutoGrupoDelivery produtoGrupo)
        {  
            var produtoGrupoRequest = new ProdutoGrupoRequest();

            produtoGrupoRequest.merchantId = merchantID;
            // New categories are always created as available, with the fixed template PADRAO.
            produtoGrupoRequest.availability = "AVAILABLE";
            produtoGrupoRequest.name = produtoGrupo.Dados.Descricao;
            produtoGrupoRequest.order = produtoGrupo.Dados.Ordem;
            produtoGrupoRequest.template = "PADRAO";
            // The local Cod, sent as text, links the remote category to the local group; Get turns
            // it back into an int.
            produtoGrupoRequest.externalCode = produtoGrupo.Dados.Cod.ToString();

            try
            {
                var response = new ProdutoGrupoResponse();

                String json = SerializacaoHelper.JsonSerialize(produtoGrupoRequest);
                var request = new Comunicacao(urlComunicacao, "/v1.0/categories")
                                                  .asParameterHeader(listaParameterHeader);

                String retorno = request.PostJsonAsync(json);
                
                // Reached only if the POST did not throw. Setting the integration code to Cod
                // makes the next Integrar call on this object take the Put branch.
                produtoGrupo.Dados.CodigoProdutoGrupoIntegracao = produtoGrupo.Dados.Cod;
            }
            catch (WebException ex)
            {
                // Starts from the generic message and replaces it with the server's response body
                // when one exists. The using block disposes the reader.
                string mensagemErro = ex.Message;

                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        mensagemErro = reader.ReadToEnd();
                    }
                }

                iFoodHelper.TrataErro(mensagemErro, "");
            }
            catch (Util.API.Exceptions.RequestException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
        }

        private void Put(ProdutoGrupoDelivery produtoGrupo)
        {
            var produtoGrupoRequest = new ProdutoGrupoRequest();

            produtoGrupoRequest.merchantId = merchantID;
            // The category is identified by externalCode in the body, because the PUT goes to the
            // same path as the POST.
            produtoGrupoRequest.externalCode = produtoGrupo.Dados.Cod.ToString();
            produtoGrupoRequest.availability = "AVAILABLE";
            produtoGrupoRequest.name = produtoGrupo.Dados.Descricao;
            // Each update sends an empty description; Post leaves description null.
            produtoGrupoRequest.description = String.Empty;
            produtoGrupoRequest.order = produtoGrupo.Dados.Ordem;

            try
            {
                var response = new ProdutoGrupoResponse();

                String json = SerializacaoHelper.JsonSerialize(produtoGrupoRequest);
                var request = new Comunicacao(urlComunicacao, "/v1.0/categories")
                                                  .asParameterHeader(listaParameterHeader);

                String retorno = request.PutJsonAsync(json);
            }
            catch (WebException ex)
            {
                string mensagemErro = ex.Message;

                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        mensagemErro = reader.ReadToEnd();
                    }
                }

                iFoodHelper.TrataErro(mensagemErro, "");
            }
            catch (Util.API.Exceptions.RequestException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
        }

        private void Delete(ProdutoGrupoDelivery produtoGrupo)
        {
            var produtoGrupoRequest = new ProdutoGrupoRequest();

            produtoGrupoRequest.merchantId = merchantID;
            produtoGrupoRequest.externalCode = produtoGrupo.Dados.Cod.ToString();
            produtoGrupoRequest.name = produtoGrupo.Dados.Descricao;
            produtoGrupoRequest.description = String.Empty;
            // Deletion is a PUT to the same endpoint with availability DELETED, not an HTTP
            // DELETE. Order is not set, so it stays 0 in the body.
            produtoGrupoRequest.availability = "DELETED";

            try
            {
                var response = new ProdutoGrupoResponse();

                String json = SerializacaoHelper.JsonSerialize(produtoGrupoRequest);
                var request = new Comunicacao(urlComunicacao, "/v1.0/categories")
                                                  .asParameterHeader(listaParameterHeader);

                String retorno = request.PutJsonAsync(json);
            }
            catch (WebException ex)
            {
                string mensagemErro = ex.Message;

                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        mensagemErro = reader.ReadToEnd();
                    }
                }

                iFoodHelper.TrataErro(mensagemErro, "");
            }
            catch (Util.API.Exceptions.RequestException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
        }

        /// <summary>
        /// Returns the result object even when an error was handled, in which case the list is not
        /// assigned by this method.
        /// </summary>
        public ProdutoGrupoDeliveryIntegradoRetorno Get()
        {
            var retorno = new ProdutoGrupoDeliveryIntegradoRetorno();

            try
            {
                List<ConsultarProdutoGrupoResponse> listaProdutoGrupo = new List<ConsultarProdutoGrupoResponse>();

                // Like the other calls, this request sends the authorization header.
                var request = new Comunicacao(urlComunicacao, "/v1.0/merchants/" + merchantID + "/menus/categories")
                                                  .asParameterHeader(listaParameterHeader);

                String response = request.GetAsync();

                // The response is read as a list of categories.
                listaProdutoGrupo = SerializacaoHelper.JsonDeserialize<List<ConsultarProdutoGrupoResponse>>(response);

                // Only AVAILABLE categories are kept, so Ativo is always true here. Categories
                // marked DELETED by Delete drop out of the result.
                retorno.ListaProdutoGruposDeliveryIntegrados = listaProdutoGrupo.Where(grup => grup.availability.Equals("AVAILABLE")).Select(grup => new ProdutoGrupoDeliveryDados
                {
                    Cod = ConversorHelper.Int(grup.externalCode),
                    Descricao = grup.name,
                    Ativo = grup.availability.Equals("AVAILABLE") ? true : false,
                    Ordem = grup.order,
                }).ToList();
            }
            catch (WebException ex)
            {
                string mensagemErro = ex.Message;

                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        mensagemErro = reader.ReadToEnd();
                    }
                }

                iFoodHelper.TrataErro(mensagemErro, "");
            }
            catch (Util.API.Exceptions.RequestException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex);
            }

            return retorno;
        }
    }
}
