/*
 * Sends an ERP receivable title to the Mercos "api/v1/titulos" endpoint and writes the outcome
 * back onto the same title object. Integrar routes the title to create, update or delete using its
 * integration code and Excluir flag. Each path builds its body with MontaJsonTitulo and sends it
 * through MercosHelper. An exception that escapes these paths is caught in Integrar and stored in
 * MensagemErro.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Mercos.Model;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;


namespace Jalritor.Integracoes.ECommerces.Mercos.Metodos
{
    internal class Titulo
    {
        private ECommerceConfiguracao _eCommerceConfiguracao = null;
        /// <summary>
        /// Headers sent with every request; the constructor replaces this empty list with the
        /// caller's.
        /// </summary>
        private List<ParameterHeader> _parameterHeader = new List<ParameterHeader>();

        public Titulo(ECommerceConfiguracao eCommerceConfiguracao, List<ParameterHeader> parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }

        /// <summary>
        /// Excluir wins over the code. A code converting to 0 creates the title and a positive one
        /// updates it. A negative code without Excluir does nothing.
        /// </summary>
        public Entidades.Titulo Integrar(Entidades.Titulo titulo)
        {
            try
            {
                if (ConversorHelper.Int(titulo.CodigoTituloIntegracao) == 0 && !titulo.Excluir)
                    Cadastrar(titulo);
                else if (ConversorHelper.Int(titulo.CodigoTituloIntegracao) > 0 && !titulo.Excluir)
                    Atualizar(titulo);
                else if (titulo.Excluir)
                    Deletar(titulo);
            }
            catch (Exception ex)
            {
                titulo.MensagemErro = ex.Message;
            }

            return titulo;
        }

        private void Cadastrar(Entidades.Titulo titulo)
        {
            try
            {
                string json = MontaJsonTitulo(titulo);

                string id = Post(json);

                // The id from the POST response is stored so later calls update this title instead
                // of creating it again.
                titulo.CodigoTituloIntegracao = id;
            }
            catch (WebException webEx)
            {
                MercosHelper.TratarErro(webEx);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }
        }

        private void Atualizar(Entidades.Titulo titulo)
        {
            try
            {
                string json = MontaJsonTitulo(titulo);

                Put(titulo.CodigoTituloIntegracao, json);
            }
            catch (WebException webEx)
            {
                MercosHelper.TratarErro(webEx);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }
        }

        /// <summary>
        /// Deletion is a PUT with excluido true. Success clears the integration code and marks
        /// MensagemErro "EXCLUIR" for the caller.
        /// </summary>
        private void Deletar(Entidades.Titulo titulo)
        {
            try
            {
                string json = MontaJsonTitulo(titulo);

                Put(titulo.CodigoTituloIntegracao, json);

                titulo.CodigoTituloIntegracao = string.Empty;

                titulo.MensagemErro = "EXCLUIR";
            }
            catch (WebException webEx)
            {
                MercosHelper.TratarErro(webEx);
            }
            catch (Exception ex)
            {

                // Non-web errors are parsed as a Mercos Erro. A "Registro não encontrado" reply
                // counts as already deleted, and anything else, including a parse failure, goes to
                // TratarErro.
                try
                {
                    Erro erro = JsonHelper.DeserializeObject<Erro>(ex.Message);

                    if (erro != null && erro.mensagem.Contains("Registro não encontrado"))
                    {
                        titulo.MensagemErro = "EXCLUIR";

                        return;
                    }

                    MercosHelper.TratarErro(ex.Message);
                }
                catch
                {
                    MercosHelper.TratarErro(ex.Message);
                }
            }
        }

        private string MontaJsonTitulo(Entidades.Titulo titulo)
        {
            // Dates are formatted as yyyy-MM-dd. A missing date becomes an empty string, which is
            // not null, so it is still serialized. cliente_id comes from converting the client's
            // integration code.
            TituloRequest tituloRequest = new TituloRequest
            {
                numero_documento = titulo.Numero,
                valor = titulo.Valor,
                cliente_id = ConversorHelper.Int(titulo.CodigoClienteIntegracao),
                data_vencimento = titulo.DataProgramacao != null ? titulo.DataProgramacao.Value.ToString("yyyy-MM-dd") : string.Empty,
                data_pagamento = titulo.DataPagamento != null ? titulo.DataPagamento.Value.ToString("yyyy-MM-dd") : string.Empty,
                observacao = titulo.Observacoes,
                arquivo_pdf = titulo.ArquivoBase64,
                excluido = titulo.Excluir,
            };

            // Null properties such as a missing Observacoes or ArquivoBase64 are omitted from the
            // JSON.
            string json = JsonHelper.SerializeObject(tituloRequest, NullValueHandling.Ignore);

            return json;
        }

        private string Post(string json)
        {
            return MercosHelper.Post(_eCommerceConfiguracao.WebService, "api/v1/titulos", _parameterHeader, json, null);
        }

        private void Put(string id, string json)
        {
            // The title's integration id forms the last segment of the URL.
            MercosHelper.Put(_eCommerceConfiguracao.WebService, "api/v1/titulos/" + id, _parameterHeader, json, null);
        }
    }
}
