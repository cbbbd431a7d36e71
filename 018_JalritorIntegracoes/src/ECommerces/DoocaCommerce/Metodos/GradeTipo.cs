/*
 * Creates or updates the remote attribute values of one grade, each GradeTipo becoming an active
 * value tied to the attribute id given to the constructor. Integrar walks ListaGradeTipos and, for
 * each item, posts to attributes/values when CodigoVariacaoIntegracao is 0 or puts to
 * attributes/values/{id} otherwise, saving the returned id on the item. A failure on one item is
 * stored in that item's MensagemErro and the loop moves on. Only TokenException leaves the method.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.DoocaCommerce.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Metodos
{
    class GradeTipo
    {
        private string urlComunicacao;
        private List<ParameterHeader> listaParameterHeader;
        /// <summary>
        /// Remote attribute id written into attribute_id of every value this instance sends. It is
        /// fixed per instance, so one GradeTipo object serves a single grade.
        /// </summary>
        private int codigoGradeIntegracao;

        public GradeTipo(string urlComunicacao, string token, int codigoGradeIntegracao)
        {
            this.urlComunicacao = urlComunicacao;

            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader()
            {
                Name = "Authorization",
                Value = "Bearer " + token
            });

            this.codigoGradeIntegracao = codigoGradeIntegracao;
        }

        public Entidades.Grade Integrar(Entidades.Grade grade)
        {
            try
            {
                // The per-item try keeps one failing value from stopping the rest. A null
                // ListaGradeTipos throws here and lands in the outer catch, which sets
                // grade.MensagemErro.
                foreach (Entidades.GradeTipo tipo in grade.ListaGradeTipos)
                {
                    try
                    {
                        if (tipo.CodigoVariacaoIntegracao == 0)
                            Post(tipo);
                        else
                            Put(tipo);
                    }
                    catch (Jalritor.Integracoes.ECommerces.Excecao.TokenException te)
                    {
                        // A token failure aborts the whole loop, so the items after this one are
                        // left unsent.
                        throw new Jalritor.Integracoes.ECommerces.Excecao.TokenException(te.Message, te);
                    }
                    catch (Exception ex)
                    {
                        tipo.MensagemErro = ex.Message;
                    }
                }
            }
            catch (Jalritor.Integracoes.ECommerces.Excecao.TokenException te)
            {
                throw new Jalritor.Integracoes.ECommerces.Excecao.TokenException(te.Message, te);
            }
            catch (Exception ex)
            {
                grade.MensagemErro = ex.Message;
            }

            return grade;
        }

        private void Post(Entidades.GradeTipo tipo)
        {
            Model.ValueAttribute value = new Model.ValueAttribute();
            Model.ValueAttribute valueResponse = new Model.ValueAttribute();

            // Each value is sent as active, whatever the state of the local item.
            value.attribute_id = codigoGradeIntegracao;
            value.name = tipo.DescricaoGradeTipo;
            value.active = true;

            try
            {
                string jsonValue = JsonHelper.SerializeObject(value);
                // Process-wide TLS setting, repeated before every request.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                string retorno = new Comunicacao(urlComunicacao, @"attributes/values", "").asParameterHeader(listaParameterHeader).PostJsonAsync(jsonValue);
                valueResponse = JsonHelper.DeserializeObject<ValueAttribute>(retorno);
                // The new id makes the next Integrar run update this value instead of creating it
                // again.
                tipo.CodigoVariacaoIntegracao = valueResponse.id;
            }
            catch (System.Net.WebException webEx)
            {
                var responseError = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var sr = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        responseError = sr.ReadToEnd();
                    }
                }
                // TrataErro always throws, so the error body read above ends up in the item's
                // MensagemErro in Integrar, prefixed with "Erro: ".
                DoocaCommerceHelper.TrataErro(responseError);
            }
            catch (Jalritor.Integracoes.ECommerces.Excecao.TokenException)
            {
                throw;
            }
            catch (Exception ex)
            {
                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        private void Put(Entidades.GradeTipo tipo)
        {
            Model.ValueAttribute value = new Model.ValueAttribute();
            Model.ValueAttribute valueResponse = new Model.ValueAttribute();

            value.attribute_id = codigoGradeIntegracao;
            value.name = tipo.DescricaoGradeTipo;
            value.active = true;

            try
            {
                string jsonValue = JsonHelper.SerializeObject(value);
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                string retorno = new Comunicacao(urlComunicacao, @"attributes/values/" + tipo.CodigoVariacaoIntegracao.ToString(), "").asParameterHeader(listaParameterHeader).PutJsonAsync(jsonValue);
                valueResponse = JsonHelper.DeserializeObject<ValueAttribute>(retorno);
                // Put also copies the id from the response, overwriting the stored one.
                tipo.CodigoVariacaoIntegracao = valueResponse.id;
            }
            catch (System.Net.WebException webEx)
            {
                var responseError = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var sr = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        responseError = sr.ReadToEnd();
                    }
                }
                DoocaCommerceHelper.TrataErro(responseError);
            }
            catch (Jalritor.Integracoes.ECommerces.Excecao.TokenException)
            {
                throw;
            }
            catch (Exception ex)
            {
                Error modelError;

                try
                {
                    // Only exceptions other than web and token exceptions reach this check. Their
                    // message is parsed as a JSON error, and any parse failure falls to the bare
                    // catch, which throws through TrataErro.
                    modelError = JsonHelper.DeserializeObject<Error>(ex.Message);

                    if (modelError.error.ToLower().Contains("register not found"))
                    {
                        // A value the server no longer has is marked "Excluir" and the method
                        // returns normally, so Integrar leaves that marker in tipo.MensagemErro.
                        tipo.MensagemErro = "Excluir";
                        return; 
                    }

                    DoocaCommerceHelper.TrataErro(ex);
                }
                catch { DoocaCommerceHelper.TrataErro(ex); }

                DoocaCommerceHelper.TrataErro(ex);
            }
        }
    }
}
