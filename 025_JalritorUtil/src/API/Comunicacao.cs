using Jalritor.Util.API.Entidades;
using Jalritor.Util.MensagemException;
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;

namespace Jalritor.Util.API
{
    public class Comunicacao
    {
        #region variaveis de controle
        private int timeOutSeconds = 60;
        private Encoding encoding = Encoding.UTF8;
        private string mediaType = "application/json";
        private AuthenticationHeaderValue authenticarionHeaderValue = null;
        private string sessionUser = string.Empty;
        private List<ParameterHeader> parameterHeader = null; 

        #endregion

        #region Propriedades
        private string baseUrl;
        private string baseUrl_Alternativa;
        private string apiUrl;
        public string MensagemFalhaComunicacao = "Serviço indisponível! Não foi possível comunicar com a API do servidor.";
        #endregion

        #region Construtores

        public Comunicacao(string baseUrl, string apiUrl, string token, string sessionUser = "", string baseUrl_Alternativa = "")
        {
            this.baseUrl = baseUrl;
            this.baseUrl_Alternativa = baseUrl_Alternativa;
            this.apiUrl = apiUrl;
            if (string.IsNullOrEmpty(this.apiUrl))
            {
                throw new Exception("apiUrl required");
            }
            if (!string.IsNullOrEmpty(token))
            {
                authenticarionHeaderValue = new Authorization().Authentication(token);
            }
            if (!string.IsNullOrEmpty(sessionUser))
            {
                this.sessionUser = sessionUser;
            }
        }
        /// <summary>
        /// Metodo que prepara e seta todas configurações para definir o time out de comunicação com o WS.
        /// </summary>
        public Comunicacao asTimeOut(int seconds)
        {
            this.timeOutSeconds = seconds;

            return this;
        }
        /// <summary>
        /// Metodo que prepara e seta todas configurações do Encoding de comunicação com o WS.
        /// </summary>   
        /// <param name="encoding"> formato de codificação </param>
        public Comunicacao asEncoding(Encoding encoding)
        {
            this.encoding = encoding;

            return this;
        }
        /// <summary>
        /// Metodo que prepara e seta todas configurações do mediaType de comunicação com o WS.
        /// </summary>   
        /// <param name="mediaType"> formato de mediaType </param>
        public Comunicacao asMediaType(string mediaType)
        {
            this.mediaType = mediaType;

            return this;
        }
        /// <summary>
        /// Metodo que prepara e seta todas configurações do AuthenticationHeaderValue de comunicação com o WS.
        /// </summary>   
        /// <param name="scheme"> Scheme </param>
        /// <param name="parameter"> Parameter </param>
        public Comunicacao asAuthenticarionHeaderValue(string scheme, string parameter)
        {
            this.authenticarionHeaderValue = new AuthenticationHeaderValue(scheme, parameter);

            return this;
        }

        public Comunicacao asParameterHeader(ParameterHeader parameterHeader)
        {
            List<ParameterHeader> lstParameterHeader = new List<ParameterHeader>();
            lstParameterHeader.Add(parameterHeader);

            return asParameterHeader(lstParameterHeader);
        }

        public Comunicacao asParameterHeader(List<ParameterHeader> parameterHeader)
        {
            this.parameterHeader = parameterHeader;

            return this;
        }
             
        #endregion

        #region Metodos Post
        /// <summary>
        /// Metodo que prepara o Post da comunicação com o WS.
        /// </summary>   
        /// <param name="messageBody"> Json da Operação </param>
        /// <param name="parameters"> Parametros Enviados por QueryString</param>
        /// <returns> Retorn json da operação WS </returns>
        public string PostJsonAsync(string messageBody, Dictionary<string, object> parameters = null)
        {
            string param = string.Empty;
            if (parameters != null)
            {
                foreach (KeyValuePair<string, object> item in parameters)
                {
                    if (!string.IsNullOrEmpty(param))
                        param += "&";
                    param += string.Format("{0}={1}", Uri.EscapeDataString(item.Key), Uri.EscapeDataString(Convert.ToString(item.Value)));
                }
            }
            if (!string.IsNullOrEmpty(param))
                param = string.Format("?{0}", param);

            return this.PostJsonAsync(messageBody, param);
        }
        /// <summary>
        /// Metodo Tentativa de Envio para a url alternativa.
        /// </summary>   
        /// <param name="messageBody"> Json da Operação </param>
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <returns> Retorn json da operação WS </returns>
        private string PostJsonAsync(string messageBody, string parameter)
        {
            HttpResponseMessage retorno;
            try
            {
                retorno = this.PostJsonAsync(messageBody, parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    retorno = this.PostJsonAsync(messageBody, parameter, true);
                    if (retorno == null)
                        throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    throw new Exception(ex2.Message, ex2.InnerException);
                }
            }

            return TratarRetornoServidor(retorno);
        }
        /// <summary>
        /// Metodo que prepara o Post da comunicação com o WS.
        /// </summary>   
        /// <param name="messageBody"> Json da Operação </param>
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <param name="urlAlternativa"> Tratativa para url alternativa </param>
        /// <returns> Retorn json da operação WS </returns>
        private HttpResponseMessage PostJsonAsync(string messageBody, string parameter, bool urlAlternativa = false)
        {
            using (var client = new HttpClient())
            {
                client.Timeout = TimeSpan.FromSeconds(this.timeOutSeconds);

                StringContent content = new StringContent(messageBody, this.encoding, this.mediaType);

                string uri;
                if (!urlAlternativa)                
                    uri = string.Format("{0}{1}", this.baseUrl, this.apiUrl);                
                else
                {
                    if(string.IsNullOrEmpty(this.baseUrl_Alternativa))
                        return null;

                    uri = string.Format("{0}{1}", this.baseUrl_Alternativa, this.apiUrl);
                }

                if (!string.IsNullOrEmpty(parameter))
                    uri = string.Format("{0}{1}", uri, parameter);

                if (this.authenticarionHeaderValue != null)
                    client.DefaultRequestHeaders.Authorization = this.authenticarionHeaderValue;                    

                if (!string.IsNullOrEmpty(this.sessionUser))
                    client.DefaultRequestHeaders.Add("session", this.sessionUser);

                if (this.parameterHeader != null)
                {
                    if (this.parameterHeader.Count > 0)
                    {
                        foreach (var item in parameterHeader)
                        {
                            client.DefaultRequestHeaders.Add(item.Name, item.Value);
                        }                        
                    }                    
                }

                return client.PostAsync(new Uri(uri), content).Result;
            }
        }
        #endregion

        #region Metodos Put
        /// <summary>
        /// Metodo que prepara o Put da comunicação com o WS.
        /// </summary>   
        /// <param name="messageBody"> Json da Operação </param>
        /// <param name="parameters"> Parametros Enviados por QueryString</param>
        /// <returns> Retorn json da operação WS </returns>
        public string PutJsonAsync(string messageBody, Dictionary<string, object> parameters = null)
        {
            string param = string.Empty;
            if (parameters != null)
            {
                foreach (KeyValuePair<string, object> item in parameters)
                {
                    if (!string.IsNullOrEmpty(param))
                        param += "&";
                    param += string.Format("{0}={1}", Uri.EscapeDataString(item.Key), Uri.EscapeDataString(Convert.ToString(item.Value)));
                }
            }
            if (!string.IsNullOrEmpty(param))
                param = string.Format("?{0}", param);

            return this.PutJsonAsync(messageBody, param);
        }
        /// <summary>
        /// Metodo Tentativa de Envio para a url alternativa.
        /// </summary>   
        /// <param name="messageBody"> Json da Operação </param>
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <returns> Retorn json da operação WS </returns>
        private string PutJsonAsync(string messageBody, string parameter)
        {
            HttpResponseMessage retorno;
            try
            {
                retorno = this.PutJsonAsync(messageBody, parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    retorno = this.PutJsonAsync(messageBody, parameter, true);
                    if (retorno == null)
                        throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    throw new Exception(ex2.Message, ex2.InnerException);
                }
            }

            return TratarRetornoServidor(retorno);
        }
        /// <summary>
        /// Metodo que prepara o Put da comunicação com o WS.
        /// </summary>   
        /// <param name="messageBody"> Json da Operação </param>
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <param name="urlAlternativa"> Tratativa para url alternativa </param>
        /// <returns> Retorn json da operação WS </returns>
        private HttpResponseMessage PutJsonAsync(string messageBody, string parameter, bool urlAlternativa = false)
        {
            using (var client = new HttpClient())
            {
                client.Timeout = TimeSpan.FromSeconds(this.timeOutSeconds);
                StringContent content = new StringContent(messageBody, this.encoding, this.mediaType);

                string uri;
                if (!urlAlternativa)
                    uri = string.Format("{0}{1}", this.baseUrl, this.apiUrl);
                else
                {
                    if (string.IsNullOrEmpty(this.baseUrl_Alternativa))
                        return null;

                    uri = string.Format("{0}{1}", this.baseUrl_Alternativa, this.apiUrl);
                }

                if (!string.IsNullOrEmpty(parameter))
                    uri = string.Format("{0}{1}", uri, parameter);
                if (this.authenticarionHeaderValue != null)
                    client.DefaultRequestHeaders.Authorization = this.authenticarionHeaderValue;
                if (!string.IsNullOrEmpty(this.sessionUser))
                    client.DefaultRequestHeaders.Add("session", this.sessionUser);

                if (this.parameterHeader != null)
                {
                    if (this.parameterHeader.Count > 0)
                    {
                        foreach (var item in parameterHeader)
                        {
                            client.DefaultRequestHeaders.Add(item.Name, item.Value);
                        }
                    }
                }

                return client.PutAsync(new Uri(uri), content).Result;
            }
        }
        #endregion

        #region Metodo Get
        /// <summary>
        /// Metodo que prepara o Get da comunicação com o WS.
        /// </summary>        
        /// <returns> Retorn json da operação WS </returns>
        public string GetAsync()
        {
            return this.GetAsync(string.Empty);
        }
        /// <summary>
        /// Metodo que prepara o Get da comunicação com o WS.
        /// </summary>   
        /// <param name="value"> Valor Enviado por queryString</param>
        /// <returns> Retorn json da operação WS </returns>
        public string GetAsync(int value)
        {
            string aux = string.Format("/{0}", value);
            return this.GetAsync(aux);
        }
        /// <summary>
        /// Metodo que prepara o Get da comunicação com o WS.
        /// </summary>   
        /// <param name="parameters"> Dicionario de parametro</param>
        /// <returns> Retorn json da operação WS </returns>
        public string GetAsync(Dictionary<string, object> parameters = null)
        {
            string param = string.Empty;
            if (parameters != null)
            {
                foreach (KeyValuePair<string, object> item in parameters)
                {
                    if (!string.IsNullOrEmpty(param))
                        param += "&";
                    param += string.Format("{0}={1}", Uri.EscapeDataString(item.Key), Uri.EscapeDataString(Convert.ToString(item.Value)));
                }
            }
            if (!string.IsNullOrEmpty(param))
                param = string.Format("?{0}", param);

            return this.GetAsync(param);
        }
        /// <summary>
        /// Metodo Tentativa de Envio para a url alternativa.
        /// </summary>   
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <returns> Retorn json da operação WS </returns>
        private string GetAsync(string parameter)
        {
            HttpResponseMessage retorno;
            try
            {
                retorno= this.GetJsonAsync(parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    retorno = this.GetJsonAsync(parameter, true);
                    if (retorno == null)
                        throw new Exception(ex.Message, ex.InnerException);
                }
                catch(Exception ex2)
                {
                    if(ex2.Message.Contains("Um ou mais erros.") || ex2.Message.Contains("One or more errors occurred."))
                    {
                        throw new Exception("Ocorreu um erro de conexão de rede.", ex2.InnerException);
                    }
                    throw new Exception(ex2.Message, ex2.InnerException);
                }
            }
            
            return TratarRetornoServidor(retorno);
        }

        /// <summary>
        /// Metodo que prepara o Get da comunicação com o WS.
        /// </summary>   
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <param name="urlAlternativa"> Tratativa para url alternativa </param>
        /// <returns> Retorn json da operação WS </returns>
        private HttpResponseMessage GetJsonAsync(string parameter, bool urlAlternativa = false)
        {
            using (var client = new HttpClient())
            {
                client.Timeout = TimeSpan.FromSeconds(this.timeOutSeconds);

                string uri;
                if (!urlAlternativa)
                    uri = string.Format("{0}{1}", this.baseUrl, this.apiUrl);
                else
                {
                    if (string.IsNullOrEmpty(this.baseUrl_Alternativa))
                        return null;

                    uri = string.Format("{0}{1}", this.baseUrl_Alternativa, this.apiUrl);
                }

                if (!string.IsNullOrEmpty(parameter))
                    uri = string.Format("{0}{1}", uri, parameter);
                if (this.authenticarionHeaderValue != null)
                    client.DefaultRequestHeaders.Authorization = this.authenticarionHeaderValue;
                if (!string.IsNullOrEmpty(this.sessionUser))
                    client.DefaultRequestHeaders.Add("session", this.sessionUser);

                if (this.parameterHeader != null)
                {
                    if (this.parameterHeader.Count > 0)
                    {
                        foreach (var item in parameterHeader)
                        {
                            client.DefaultRequestHeaders.Add(item.Name, item.Value);
                        }
                    }
                }

                return client.GetAsync(new Uri(uri)).Result;
            }
        }
        #endregion

        #region Metodo Delete
        /// <summary>
        /// Metodo que prepara o Delete da comunicação com o WS.
        /// </summary>
        /// <returns> Retorn json da operação WS </returns>
        public string DeleteAsync()
        {
            return this.DeleteAsync(string.Empty);
        }
        /// <summary>
        /// Metodo que prepara o Delete da comunicação com o WS.
        /// </summary>
        /// <param name="value"> Valor Enviado por queryString</param>
        /// <returns> Retorn json da operação WS </returns>
        public string DeleteAsync(int value)
        {
            string aux = string.Format("/{0}",value);

            return this.DeleteAsync(aux);
        }
        /// <summary>
        /// Metodo que prepara o Delete da comunicação com o WS.
        /// </summary>
        /// <param name="parameters"> Dicionario de parametro</param>
        /// <returns> Retorn json da operação WS </returns>
        public string DeleteAsync(Dictionary<string, object> parameters = null)
        {
            string param = string.Empty;
            if (parameters != null)
            {
                foreach (KeyValuePair<string, object> item in parameters)
                {
                    if (!string.IsNullOrEmpty(param))
                        param += "&";
                    param += string.Format("{0}={1}", Uri.EscapeDataString(item.Key), Uri.EscapeDataString(Convert.ToString(item.Value)));
                }
            }
            if (!string.IsNullOrEmpty(param))
                param = string.Format("?{0}", param);

            return this.DeleteAsync(param);
        }
        /// <summary>
        /// Metodo Tentativa de Envio para a url alternativa.
        /// </summary>   
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <returns> Retorn json da operação WS </returns>
        private string DeleteAsync(string parameter)
        {
            HttpResponseMessage retorno;
            try
            {
                retorno = this.DeleteAsync(parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    retorno = this.DeleteAsync(parameter, true);
                    if (retorno == null)
                        throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    throw new Exception(ex2.Message, ex2.InnerException);
                }
            }

            return TratarRetornoServidor(retorno);
        }
        /// <summary>
        /// Metodo que prepara o Delete da comunicação com o WS.
        /// </summary>
        /// <param name="parameter"> Parametros Enviados por QueryString</param>
        /// <param name="urlAlternativa"> Tratativa para url alternativa </param>
        /// <returns> Retorn json da operação WS </returns>
        private HttpResponseMessage DeleteAsync(string parameter, bool urlAlternativa = false)
        {
            using (var client = new HttpClient())
            {
                client.Timeout = TimeSpan.FromSeconds(this.timeOutSeconds);

                string uri;
                if (!urlAlternativa)
                    uri = string.Format("{0}{1}", this.baseUrl, this.apiUrl);
                else
                {
                    if (string.IsNullOrEmpty(this.baseUrl_Alternativa))
                        return null;

                    uri = string.Format("{0}{1}", this.baseUrl_Alternativa, this.apiUrl);
                }

                if (!string.IsNullOrEmpty(parameter))
                    uri = string.Format("{0}{1}", uri, parameter);
                if (this.authenticarionHeaderValue != null)
                    client.DefaultRequestHeaders.Authorization = this.authenticarionHeaderValue;
                if (!string.IsNullOrEmpty(this.sessionUser))
                    client.DefaultRequestHeaders.Add("session", this.sessionUser);

                if (this.parameterHeader != null)
                {
                    if (this.parameterHeader.Count > 0)
                    {
                        foreach (var item in parameterHeader)
                        {
                            client.DefaultRequestHeaders.Add(item.Name, item.Value);
                        }
                    }
                }

                return client.DeleteAsync(new Uri(uri)).Result;
            }
        }
        #endregion

        /// <summary>
        /// Metodo que Faz todos processamentos do retorno do WS, tratando todos dados que envolvem o servidor.
        /// </summary>   
        /// <param name="response"> Parametros HttpResponseMessage</param>
        /// <returns> Retorn json da operação WS </returns>
        private string TratarRetornoServidor(HttpResponseMessage response)
        {
            var content = response.Content.ReadAsStringAsync().Result.ToString();

            if ((response.StatusCode == HttpStatusCode.OK || response.StatusCode == HttpStatusCode.Created) || response.StatusCode == HttpStatusCode.Accepted || response.StatusCode == HttpStatusCode.NoContent)
            {
                return content;
            }
            else
            {
                if ((int)response.StatusCode < 500)
                {
                    throw new RequestException(content, response.StatusCode);
                }
                else if (response.StatusCode == HttpStatusCode.ServiceUnavailable)
                    throw new RequestException(this.MensagemFalhaComunicacao);
                else                
                    throw new RequestException(content, response.StatusCode);                
            }
        }
    }
}
