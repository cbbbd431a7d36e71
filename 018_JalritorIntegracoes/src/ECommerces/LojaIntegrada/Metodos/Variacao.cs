/*
 * Registers the options of a grade in the store. Each GradeTipo without a store id is posted by
 * name under the grade given to the constructor, and the returned id is stored on it. Items that
 * already have an id are not sent again and get an error message instead. Failures stay on their
 * item and the loop continues, except a TokenException, which ends it.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Model;
using Jalritor.Util.API;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Metodos
{
    internal class Variacao
    {       
        #region Propriedades

        private string urlComunicacao { get; set; }
        private int codigoGradeIntegracao  { get; set; }
        /// <summary>
        /// Query parameters (format and both keys), built once in the constructor and sent with
        /// each request.
        /// </summary>
        private Dictionary<string, object> dictionary { get; set; }
       
        #endregion

        #region Métodos

        public Variacao(string urlComunicacao, string chaveApi, string chaveAplicacao, int codigoGradeIntegracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.codigoGradeIntegracao = codigoGradeIntegracao;

            this.dictionary = new Dictionary<string, object>();
            dictionary.Add("format", "json");
            dictionary.Add("chave_api", chaveApi);
            dictionary.Add("chave_aplicacao", chaveAplicacao);

        }

        /// <summary>
        /// Returns the same grade, with ids and messages set on its items.
        /// </summary>
        public Entidades.Grade Integrar(Entidades.Grade grade)
        {
            foreach (GradeTipo gradeTipo in grade.ListaGradeTipos)
            {
                try
                {
                    // Only an id of exactly 0 counts as new; any other value, negative included,
                    // takes the rejection branch, whose message lands in the item's MensagemErro.
                    if (gradeTipo.CodigoVariacaoIntegracao == 0)
                        this.Post(gradeTipo);
                    else
                        throw new Exception("Grade/Tipo já cadastrado. Não é possível atualizar as informações.");
                }
                catch (Excecao.TokenException ex)
                {
                    throw new Excecao.TokenException(ex.Message, ex);
                }
                catch (Exception ex)
                {
                    gradeTipo.MensagemErro = ex.Message;
                }
            }
           
            return grade;

        }

        /// <summary>
        /// Only the description is sent, as nome; e.g. grade id 7 posts to "/grade/7/variacao".
        /// Unlike the product classes, no pause follows this call.
        /// </summary>
        private void Post(GradeTipo gradeTipo)
        {
            PostVariacaoRequest pvr = new PostVariacaoRequest();
            PostVariacaoResponse pvres = new PostVariacaoResponse();

            pvr.nome = gradeTipo.DescricaoGradeTipo;
           
            try
            {
                var json = JsonHelper.SerializeObject(pvr);
                var retorno = new Comunicacao(urlComunicacao, "/grade/" + codigoGradeIntegracao.ToString() + "/variacao").PostJsonAsync(json, dictionary);

                pvres = JsonHelper.DeserializeObject<PostVariacaoResponse>(retorno);
                // The response id passes through ConversorHelper.Int before it is stored.
                gradeTipo.CodigoVariacaoIntegracao = ConversorHelper.Int(pvres.id);                
            }
            catch (WebException e)
            {
                // Uses the error response body when the server sent one, and the exception text
                // otherwise.
                string ret = e.Message;
                if (e.Response != null)
                {
                    using (var reader = new StreamReader(e.Response.GetResponseStream()))
                    {
                        ret = reader.ReadToEnd();
                    }
                }
                LojaIntegradaHelper.TrataErro(ret);
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }
        }
        #endregion
    }
}
