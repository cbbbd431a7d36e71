/*
 * Creates a grade on the store from a local grade entity and stores the new remote id back on that
 * entity. Integrar posts a grade only when its integration code is still zero; for any other grade
 * it records an error on the entity instead of updating it. Post builds the request from the grade
 * description, sends it to "/grades/" and copies the returned id. Its failures go through
 * LojaIntegradaHelper.TrataErro, which always throws.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Metodos
{
    internal class Grade
    {
        private string urlComunicacao;
        private Dictionary<string, object> dictionary;

        public Grade(string urlComunicacao, string chaveApi, string chaveAplicacao)
        {
            this.urlComunicacao = urlComunicacao;

            dictionary = new Dictionary<string, object>();
            dictionary.Add("format", "json");
            dictionary.Add("chave_api", chaveApi);
            dictionary.Add("chave_aplicacao", chaveAplicacao);
        }

        /// <summary>
        /// Returns the same object it was given, mutated: either CodigoGradeIntegracao is filled or
        /// MensagemErro holds the failure text. Entidades.Grade is written qualified because the
        /// bare name Grade resolves to this class.
        /// </summary>
        public Entidades.Grade Integrar(Entidades.Grade grade)
        {
            try
            {
                if (grade.CodigoGradeIntegracao == 0)
                    Post(grade);
                else
                    throw new Exception("Não é possível alterar a grade na Loja Integrada");
            }
            catch (TokenException ex)
            {
                throw new TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                grade.MensagemErro = ex.Message;
            }

            return grade;
        }

        private void Post(Entidades.Grade grade)
        {
            var gradeRequest = new PostGradeRequest();
            var gradeResponse = new PostGradeResponse();

            // Both the name and the visible name are taken from DescricaoGrade.
            gradeRequest.nome = grade.DescricaoGrade;
            gradeRequest.nome_visivel = grade.DescricaoGrade;

            try
            {
                string requestJson = JsonHelper.SerializeObject(gradeRequest);
                string responseJson = new Comunicacao(urlComunicacao, "/grades/").PostJsonAsync(requestJson, dictionary);

                gradeResponse = JsonHelper.DeserializeObject<PostGradeResponse>(responseJson);

                // Once this is set, a later Integrar on the same entity takes the error branch
                // instead of posting again.
                grade.CodigoGradeIntegracao = gradeResponse.id;
            }
            catch (WebException ex)
            {
                string details = ex.Message;

                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        details = reader.ReadToEnd();
                    }
                }

                LojaIntegradaHelper.TrataErro(details);
            }
            catch (Exception e)
            {
                LojaIntegradaHelper.TrataErro(e);
            }
        }
    }
}
