/*
 * Creates or updates one remote attribute for a local grade through the Dooca REST API, sending
 * the grade description as an active attribute and copying the returned id back. Integrar sends a
 * POST when CodigoGradeIntegracao is 0 and a PUT otherwise. Post and Put turn every failure into
 * an exception through DoocaCommerceHelper.TrataErro. Integrar catches it and stores it on the
 * grade, except TokenException, which goes on to the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Integracoes.ECommerces.DoocaCommerce.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;


namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Metodos
{
    class Grade
    {
        private string urlComunicacao;
        /// <summary>
        /// Built once in the constructor with the Bearer token and sent on every request this
        /// instance makes.
        /// </summary>
        private List<ParameterHeader> listaParameterHeader;

        public Grade(string urlComunicacao, string token)
        {
            this.urlComunicacao = urlComunicacao;

            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader()
            {
                Name = "Authorization",
                Value = "Bearer " + token
            });
        }

        /// <summary>
        /// Returns the same grade it was given, so callers must check MensagemErro: it holds the
        /// failure text, or "Excluir" when an update finds no remote record.
        /// </summary>
        public Jalritor.Integracoes.ECommerces.Entidades.Grade Integrar(Jalritor.Integracoes.ECommerces.Entidades.Grade grade)
        {
            try
            {
                if (grade.CodigoGradeIntegracao == 0)
                    Post(grade);
                else
                    Put(grade);
            }
            catch (Jalritor.Integracoes.ECommerces.Excecao.TokenException te)
            {
                // Token failures are rewrapped and rethrown, so they reach the caller instead of
                // being recorded on the grade.
                throw new Jalritor.Integracoes.ECommerces.Excecao.TokenException(te.Message, te);
            }
            catch (Exception ex)
            {
                grade.MensagemErro = ex.Message;
            }

            return grade;
        }

        private void Post(Jalritor.Integracoes.ECommerces.Entidades.Grade grade)
        {
            Model.Attribute modelAttribue = new Model.Attribute();
            Model.AttributeResponse modelResponse = new Model.AttributeResponse();

            modelAttribue.name = grade.DescricaoGrade;
            modelAttribue.active = true;

            try
            {
                string jsonProduto = JsonHelper.SerializeObject(modelAttribue);
                // Sets the process-wide TLS version before each request, which also affects every
                // later ServicePointManager connection.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                string retorno = new Comunicacao(urlComunicacao, @"attributes/", "").asParameterHeader(listaParameterHeader).PostJsonAsync(jsonProduto);
                modelResponse = JsonHelper.DeserializeObject<AttributeResponse>(retorno);
                // Storing the new id makes later Integrar calls take the Put path for this grade.
                grade.CodigoGradeIntegracao = modelResponse.id;
            }
            catch (System.Net.WebException webEx)
            {
                var responseError = webEx.Message;
                // When the server answered, its error body replaces the generic WebException text.
                // TrataErro then throws, so a web failure never ends this method normally.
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
                DoocaCommerceHelper.TrataErro(ex);
            }
        }

        private void Put(Jalritor.Integracoes.ECommerces.Entidades.Grade grade)
        {
            Model.Attribute modelAttribue = new Model.Attribute();
            Model.AttributeResponse modelResponse = new Model.AttributeResponse();

            modelAttribue.name = grade.DescricaoGrade;
            modelAttribue.active = true;

            try
            {
                string jsonProduto = JsonHelper.SerializeObject(modelAttribue);
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                string retorno = new Comunicacao(urlComunicacao, @"attributes/" + grade.CodigoGradeIntegracao.ToString(), "").asParameterHeader(listaParameterHeader).PutJsonAsync(jsonProduto);
                modelResponse = JsonHelper.DeserializeObject<AttributeResponse>(retorno);
                grade.CodigoGradeIntegracao = modelResponse.id;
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
                Model.Error modelError;
                try
                {
                    // Only exceptions other than WebException and TokenException get here. Their
                    // message is parsed as a JSON error object, and if parsing fails or the text
                    // does not match, the bare catch throws through TrataErro.
                    modelError = JsonHelper.DeserializeObject<Model.Error>(ex.Message);

                    if (modelError.error.ToLower().Contains("register not found"))
                    {
                        // A missing remote attribute is reported as "Excluir" and the method
                        // returns without throwing, so Integrar keeps this marker as the grade's
                        // MensagemErro.
                        grade.MensagemErro = "Excluir";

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
