/*
 * Wraps HttpClient so a caller can configure a REST call with chained as… setters and then send it
 * with one blocking GET, POST, PUT, PATCH or DELETE call that returns the response body as a
 * string. Each send builds a fresh handler and HttpClient, and DefineComunicacao copies the stored
 * timeout, URL pieces, authorization, session and custom headers onto it. Every verb uses the same
 * two-step wrapper: try baseUrl, and on any exception try baseUrl_Alternativa, with transport
 * failures reported through TratarExcecao as a plain Exception. The response then goes through
 * TratarRetornoServidor, which returns the body for success codes and throws RequestException
 * otherwise. Setters must be called before the request method, because each send reads the fields
 * at that moment.
 */
using Evvavex.Serialization.Json;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security.Cryptography.X509Certificates;
using System.Text;

namespace Jalritor.Util.API
{
    /// <summary>
    /// Classe pra manusear as comunicações sem a necessidade de criar e gerenciar todos os seus parametros em várias situações
    /// Lembrar de passar os parametros de autenticação ao ficar manuseando a comunicação
    /// </summary>
    public class Comunicacao
    {
        /// <summary>
        /// DefineComunicacao applies this to every HttpClient with TimeSpan.FromSeconds, and the
        /// GET and DELETE paths also apply it. HttpClient rejects zero or negative values, so it
        /// must stay positive.
        /// </summary>
        private int timeOutSeconds = 60;
        /// <summary>
        /// Sets the character encoding for the string bodies of POST, PUT, PATCH and
        /// DELETE-with-body. Byte-array and multipart bodies do not use it, and neither does
        /// response reading.
        /// </summary>
        private Encoding encoding = Encoding.UTF8;
        /// <summary>
        /// When set, GET requests send it as Accept-Encoding, and successful responses are
        /// decompressed by RetornaConteudoDescompactado, which handles only "gzip".
        /// </summary>
        private string acceptedEncoding = null;
        /// <summary>
        /// Content type for request bodies built here, including the byte-array POST; multipart
        /// requests send the form's own boundary type instead.
        /// </summary>
        private string mediaType = "application/json";
        private string baseUrl;
        /// <summary>
        /// Optional fallback host. When it is empty, the retry step returns null, so the first
        /// failure becomes the reported error.
        /// </summary>
        private string baseUrl_Alternativa;
        private string apiUrl;
        private bool useCookies = true;
        /// <summary>
        /// Created lazily by addFormDataValue and kept for the life of the object, so parts
        /// accumulate across calls until PostMultiPartFormData sends them.
        /// </summary>
        private MultipartFormDataContent multipartFormDataContent;
        private AuthenticationHeaderValue authenticationHeaderValue = null;//autenticação que assume como parâmetro um scheme e um valor, ex.: Basic em qualquer ordem
        private string digestLogin = null;//autententicação digest
        private string digestPassword = null;
        /// <summary>
        /// When set, it is attached as a client certificate on the handler of every HTTP request
        /// built here.
        /// </summary>
        private X509Certificate2 certificado;

        private string sessionUser = string.Empty;//session de usuário usada por API Gateway por exemplo
        private List<ParameterHeader> parameterHeader = null;//parametros de header em geral

        /// <summary>
        /// Each as… setter stores one value and returns the same instance, so calls chain, e.g. new
        /// Comunicacao(b, a).asTimeOut(30).asAuthenticationHeaderBaerer(t).GetAsync().
        /// </summary>
        public Comunicacao asTimeOut(int seconds)
        {
            timeOutSeconds = seconds;
            return this;
        }

        public Comunicacao asEncoding(Encoding encoding)
        {
            this.encoding = encoding;
            return this;
        }

        public Comunicacao asAcceptedEncoding(string acceptedEncoding)
        {
            this.acceptedEncoding = acceptedEncoding;
            return this;
        }

        public Comunicacao asCertificado(X509Certificate2 certificado)
        {
            this.certificado = certificado;
            return this;
        }

        public Comunicacao asMediaType(string mediaType)
        {
            this.mediaType = mediaType;
            return this;
        }
        
        /// <summary>
        /// Adds one part to the shared multipart form. A null or empty filename adds a named part;
        /// otherwise the part is added as a file with that filename.
        /// </summary>
        public Comunicacao addFormDataValue(HttpContent content, string name, string filename = "")
        //sample: addFormDataValue(new StringContent(myString), "myString") or
        //addFormDataValue(new ByteArrayContent(myBytes), "myBytes", "myFilename")
        {
            if (multipartFormDataContent == null) multipartFormDataContent = new MultipartFormDataContent();

            if (string.IsNullOrEmpty(filename))
                multipartFormDataContent.Add(content, name);
            else
                multipartFormDataContent.Add(content, name, filename);

            return this;
        }

        /// <summary>
        /// The Basic, Bearer, OAuth and custom setters all write this same field, so whichever is
        /// called last decides the Authorization header.
        /// </summary>
        public Comunicacao asAuthenticationHeaderValue(string scheme, string parameter)
        {
            authenticationHeaderValue = new AuthenticationHeaderValue(scheme, parameter);
            return this;
        }

        /// <summary>
        /// Older spelling of asAuthenticationHeaderValue, still called by the PDV synchroniser.
        /// </summary>
        public Comunicacao asAuthenticarionHeaderValue(string scheme, string parameter)
        {
            return asAuthenticationHeaderValue(scheme, parameter);
        }

        public Comunicacao asAuthenticationHeaderBasic(string token)
        {
            authenticationHeaderValue = new AuthenticationHeader().AuthenticationBasic(token);
            return this;
        }

        /// <summary>
        /// Digest credentials are kept apart from the Authorization header and are used only by GET
        /// requests, which register them for baseUrl.
        /// </summary>
        public Comunicacao asAuthenticationHeaderDigest(string login, string password)
        {
            digestLogin = login;
            digestPassword = password;
            return this;
        }

        public Comunicacao asAuthenticationHeaderBaerer(string token)
        {
            authenticationHeaderValue = new AuthenticationHeader().AuthenticationBaerer(token);
            return this;
        }

        public Comunicacao asAuthenticationHeaderOAuth(string token)
        {
            authenticationHeaderValue = new AuthenticationHeader().AuthenticationOAuth(token);
            return this;
        }

        /// <summary>
        /// Replaces any earlier header list with a new one-item list instead of appending to it.
        /// </summary>
        public Comunicacao asParameterHeader(ParameterHeader parameterHeader)
        {
            var list = new List<ParameterHeader>();
            list.Add(parameterHeader);
            return asParameterHeader(list);
        }

        /// <summary>
        /// The caller's list is stored by reference, not copied, so a GET with acceptedEncoding set
        /// appends an Accept-Encoding entry to that same list.
        /// </summary>
        public Comunicacao asParameterHeader(List<ParameterHeader> parameterHeader)
        {
            this.parameterHeader = parameterHeader;
            return this;
        }

        public Comunicacao asSesseionUser(string sessionUser)
        {
            this.sessionUser = sessionUser;
            return this;
        }

        public Comunicacao asUseCookies(bool useCookies)
        {
            this.useCookies = useCookies;
            return this;
        }

        /// <summary>
        /// Message of the RequestException raised on a 503 response; being public, callers can
        /// replace it.
        /// </summary>
        public string MensagemFalhaComunicacao = "Serviço indisponível! Não foi possível comunicar com a API do servidor.";

        public Comunicacao(string baseUrl, string apiUrl, string baseUrl_Alternativa = "")
        {
            this.baseUrl = baseUrl;
            this.baseUrl_Alternativa = baseUrl_Alternativa;
            this.apiUrl = apiUrl;

            // Throws before any other setup when apiUrl is null or empty, because apiUrl is the
            // one URL part every request uses.
            if (string.IsNullOrEmpty(this.apiUrl))
            {
                throw new Exception("apiUrl required");
            }

            // ORs TLS 1.1 and 1.2 into the process-wide protocol set, keeping any protocols
            // already enabled; the change affects every connection in the process.
            ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
        }

        /// <summary>
        /// Older form of the constructor: a token, when given, is sent with the Basic scheme and a
        /// session user as the "session" header.
        /// </summary>
        public Comunicacao(string baseUrl, string apiUrl, string token, string sessionUser, string baseUrl_Alternativa)
            : this(baseUrl, apiUrl, baseUrl_Alternativa)
        {
            if (!string.IsNullOrEmpty(token)) asAuthenticationHeaderBasic(token);
            if (!string.IsNullOrEmpty(sessionUser)) asSesseionUser(sessionUser);
        }

        /// <summary>
        /// MontaParametros turns the dictionary into a query string appended after apiUrl, e.g.
        /// {id=5} gives "?id=5".
        /// </summary>
        public string PostJsonAsync(string messageBody, Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            return PostJsonAsync(messageBody, parameter);
        }

        /// <summary>
        /// Byte-array overload: query handling is the same, but the body is sent raw with the
        /// mediaType content type.
        /// </summary>
        public string PostJsonAsync(byte[] messageBody, Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            return PostByteArrayAsync(messageBody, parameter);
        }

        private string PostJsonAsync(string messageBody, string parameter)
        {
            var response = PostJsonAsyncHttpResponse(messageBody, parameter);

            return TratarRetornoServidor(response);
        }

        /// <summary>
        /// Faz um post retornando o header
        /// </summary>
        public ResponseWithHeaders PostJsonAsyncWithHeaders(string messageBody, Dictionary<string, object> parameters = null)
        {
            // Headers is read after TratarRetornoServidor returns, so headers are handed back only
            // for success responses; any other status throws first.
            var parameter = MontaParametros(parameters);

            var response = PostJsonAsyncHttpResponse(messageBody, parameter);

            return new ResponseWithHeaders()
            {
                Json = TratarRetornoServidor(response),
                Headers = response.Headers,
            };
        }

        /// <summary>
        /// Sends to baseUrl first, and any exception (a refused connection, or a timeout surfacing
        /// through .Result) triggers one attempt against baseUrl_Alternativa. An HTTP error status
        /// raises no exception, so it is not retried and goes on to TratarRetornoServidor. If no
        /// alternate is set, the second attempt returns null and the first failure's message and
        /// inner exception are rethrown, so TratarExcecao reports the original problem. The
        /// byte-array, multipart, PUT, GET, DELETE and PATCH paths repeat this same pattern.
        /// </summary>
        private HttpResponseMessage PostJsonAsyncHttpResponse(string messageBody, string parameter)
        {
            // This object is replaced on every path that returns: success assigns the real
            // response, and every failure ends in TratarExcecao, which always throws.
            var httpResponseMessage = new HttpResponseMessage();

            try
            {
                httpResponseMessage = PostJsonAsyncHttpResponse(messageBody, parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    httpResponseMessage = PostJsonAsyncHttpResponse(messageBody, parameter, true);

                    // Reached only when the alternate URL is empty. The first exception is raised
                    // again so that it, rather than a null response, reaches the catch below.
                    if (httpResponseMessage == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return httpResponseMessage;
        }

        /// <summary>
        /// Builds a new handler and HttpClient per attempt and disposes them with the using block,
        /// so any cookies the handler keeps last only for this one request.
        /// </summary>
        private HttpResponseMessage PostJsonAsyncHttpResponse(string messageBody, string parameter, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }
            using (var httpClient = new HttpClient(handler))
            {
                var httpContent = new StringContent(messageBody, encoding, mediaType);

                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                // Only the alternate attempt can yield an empty URL, since the primary URL always
                // contains a non-empty apiUrl.
                if (string.IsNullOrEmpty(url))
                    return null;

                // .Result blocks until the response arrives; a failure comes out wrapped in an
                // AggregateException, whose generic message TratarExcecao recognises.
                return httpClient.PostAsync(new Uri(url), httpContent).Result;
            }
        }

        private string PostByteArrayAsync(byte[] messageBody, string parameter)
        {
            var response = new HttpResponseMessage();

            try
            {
                response = PostByteArrayAsync(messageBody, parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    response = PostByteArrayAsync(messageBody, parameter, true);

                    if (response == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return TratarRetornoServidor(response);
        }

        private HttpResponseMessage PostByteArrayAsync(byte[] messageBody, string parameter, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }
            using (var httpClient = new HttpClient(handler))
            {
                var byteArrayContent = new ByteArrayContent(messageBody);
                // The content type is taken from mediaType alone with no charset parameter; the
                // bytes go out exactly as given.
                byteArrayContent.Headers.ContentType = new MediaTypeHeaderValue(mediaType);

                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                if (string.IsNullOrEmpty(url))
                    return null;

                return httpClient.PostAsync(new Uri(url), byteArrayContent).Result;
            }
        }
        /// <summary>
        /// Envia para POST o MultipartFormDataContant após ter adicionado algum item com o método addFormDataValue
        /// </summary>
        public string PostMultiPartFormData(string parameter = null)
        {
            var response = new HttpResponseMessage();

            try
            {
                response = PostMultiPartFormData(parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    response = PostMultiPartFormData(parameter, true);

                    if (response == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return TratarRetornoServidor(response);
        }

        private HttpResponseMessage PostMultiPartFormData(string parameter = null, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }
            using (var httpClient = new HttpClient(handler))
            {
                // The URL is resolved before the body is built, so a missing alternate returns
                // null without copying the form.
                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                if (string.IsNullOrEmpty(url))
                    return null;

                HttpContent content = null;
                // If no parts were added, content stays null and the POST goes out with no body.
                if (multipartFormDataContent != null)
                {
                    // Serialises the form to bytes and copies its Content-Type, which carries the
                    // multipart boundary, into a new content object. Each attempt sends that copy
                    // while the stored form stays in the field.
                    content = new ByteArrayContent(multipartFormDataContent.ReadAsByteArrayAsync().Result);
                    content.Headers.ContentType = multipartFormDataContent.Headers.ContentType;
                }

                return httpClient.PostAsync(new Uri(url), content).Result;
            }
        }

        public string PutJsonAsync(string messageBody, Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            return PutJsonAsync(messageBody, parameter);
        }

        private string PutJsonAsync(string messageBody, string parameter)
        {
            var response = new HttpResponseMessage();

            try
            {
                response = PutJsonAsync(messageBody, parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    response = PutJsonAsync(messageBody, parameter, true);

                    if (response == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return TratarRetornoServidor(response);
        }

        private HttpResponseMessage PutJsonAsync(string messageBody, string parameter, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }
            using (var httpClient = new HttpClient(handler))
            {
                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                if (string.IsNullOrEmpty(url))
                    return null;

                var httpContent = new StringContent(messageBody, encoding, mediaType);

                return httpClient.PutAsync(new Uri(url), httpContent).Result;
            }
        }

        /// <summary>
        /// Sends a GET to baseUrl followed by apiUrl, with nothing appended.
        /// </summary>
        public string GetAsync()
        {
            return GetAsync(string.Empty);
        }

        /// <summary>
        /// Appends the number as a path segment, e.g. with apiUrl "/itens", value 5 gives
        /// "/itens/5".
        /// </summary>
        public string GetAsync(int value)
        {
            var parameter = string.Format("/{0}", value);

            return GetAsync(parameter);
        }

        /// <summary>
        /// A null or empty dictionary gives an empty parameter, the same request as GetAsync().
        /// </summary>
        public string GetAsync(Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            return GetAsync(parameter);
        }

        /// <summary>
        /// The string is appended verbatim after apiUrl, so the caller supplies its own "/" or "?".
        /// </summary>
        public string GetAsync(string parameter)
        {
            var response = GetJsonAsync(parameter);

            return TratarRetornoServidor(response);
        }

        /// <summary>
        /// retorna o corpo da resposta como array de bytes, 
        /// sem manipulações do body como decodificação e/ou conversões de string (caso tenha usado estas estratégias ao utilizar essa comunicação) 
        /// </summary>
        public byte[] GetByteArrayAsync()
        {
            // Skips TratarRetornoServidor, so no status check or decompression is applied, and
            // error bodies also come back as bytes.
            var response = GetJsonAsync("");

            return response.Content.ReadAsByteArrayAsync().GetAwaiter().GetResult();
        }

        /// <summary>
        /// Faz um get retornando o header
        /// </summary>
        public ResponseWithHeaders GetAsyncWithHeaders(Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            var response = GetJsonAsync(parameter);

            return new ResponseWithHeaders()
            {
                Json = TratarRetornoServidor(response),
                Headers = response.Headers,
            };
        }

        private HttpResponseMessage GetJsonAsync(string parameter)
        {
            var httpResponseMessage = new HttpResponseMessage();

            try
            {
                httpResponseMessage = GetJsonAsync(parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    httpResponseMessage = GetJsonAsync(parameter, true);

                    if (httpResponseMessage == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return httpResponseMessage;
        }

        /// <summary>
        /// GET is the only verb that applies digest credentials and the Accept-Encoding header.
        /// </summary>
        private HttpResponseMessage GetJsonAsync(string parameter, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }

            // Digest is enabled when either the login or the password is non-blank. The credential
            // is registered with the "Digest" scheme for the baseUrl URI.
            if (!string.IsNullOrWhiteSpace(digestLogin) || !string.IsNullOrWhiteSpace(digestPassword))
            {
                handler.Credentials = new CredentialCache()
                {
                    {new Uri(baseUrl), "Digest", new NetworkCredential(digestLogin, digestPassword)}
                };
            }
            // The header reaches the request through the parameterHeader list that
            // DefineComunicacao copies; TratarRetornoServidor does the matching decompression.
            if (!string.IsNullOrWhiteSpace(acceptedEncoding))
            {
                if (parameterHeader == null) parameterHeader = new List<ParameterHeader>();
                parameterHeader.Add(new ParameterHeader()
                { Name="Accept-Encoding", Value=acceptedEncoding});
            }
            using (var httpClient = new HttpClient(handler))
            {

                httpClient.Timeout = TimeSpan.FromSeconds(timeOutSeconds);

                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                if (string.IsNullOrEmpty(url))
                    return null;

                return httpClient.GetAsync(new Uri(url)).Result;
            }
        }

        public string DeleteAsync()
        {
            return DeleteAsync(string.Empty);
        }

        public string DeleteAsync(int value)
        {
            // The number becomes a path segment, e.g. 7 gives "/7".
            var parameter = string.Format("/{0}", value);

            return DeleteAsync(parameter);
        }

        public string DeleteAsync(Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            return DeleteAsync(parameter);
        }

        /// <summary>
        /// Esse verbo http não é um padrão do protocolo tcp, por isso deve se utilizar o método normal de delete. 
        /// Mas, algumas API's suprem essa falta, inclusive a OpenData do IBGE 
        /// </summary>
        public string DeleteWithBodyAsync(string messageBody, Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            return DeleteWithBodyAsync(messageBody, parameter);
        }

        private string DeleteAsync(string parameter)
        {
            var response = new HttpResponseMessage();

            try
            {
                response = DeleteAsync(parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    response = DeleteAsync(parameter, true);

                    if (response == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return TratarRetornoServidor(response);
        }

        private HttpResponseMessage DeleteAsync(string parameter, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }
            using (var httpClient = new HttpClient(handler))
            {
                httpClient.Timeout = TimeSpan.FromSeconds(timeOutSeconds);

                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                if (string.IsNullOrEmpty(url))
                    return null;

                return httpClient.DeleteAsync(new Uri(url)).Result;
            }
        }

        private string DeleteWithBodyAsync(string messageBody, string parameter)
        {
            var response = new HttpResponseMessage();

            try
            {
                response = DeleteWithBodyAsync(messageBody, parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    response = DeleteWithBodyAsync(messageBody, parameter, true);

                    if (response == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return TratarRetornoServidor(response);
        }

        /// <summary>
        /// HttpClient's DeleteAsync takes no body, so this builds an HttpRequestMessage with the
        /// DELETE method and a string body and sends it with SendAsync.
        /// </summary>
        private HttpResponseMessage DeleteWithBodyAsync(string messageBody, string parameter, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }
            using (var httpClient = new HttpClient(handler))
            {
                httpClient.Timeout = TimeSpan.FromSeconds(timeOutSeconds);

                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                if (string.IsNullOrEmpty(url))
                    return null;

                var httpRequestMessage =
                    new HttpRequestMessage(HttpMethod.Delete, new Uri(url))
                    {
                        Content = new StringContent(messageBody, encoding, mediaType)
                    };

                return httpClient.SendAsync(httpRequestMessage).Result;
            }
        }

        public string PatchJsonAsync(string messageBody, Dictionary<string, object> parameters = null)
        {
            var parameter = MontaParametros(parameters);

            return PatchJsonAsync(messageBody, parameter);
        }

        private string PatchJsonAsync(string messageBody, string parameter)
        {
            var response = new HttpResponseMessage();

            try
            {
                response = PatchJsonAsync(messageBody, parameter, false);
            }
            catch (Exception ex)
            {
                try
                {
                    response = PatchJsonAsync(messageBody, parameter, true);

                    if (response == null) throw new Exception(ex.Message, ex.InnerException);
                }
                catch (Exception ex2)
                {
                    TratarExcecao(ex2);
                }
            }

            return TratarRetornoServidor(response);
        }

        private HttpResponseMessage PatchJsonAsync(string messageBody, string parameter, bool urlAlternativa = false)
        {
            var handler = new WebRequestHandler { UseCookies = useCookies };
            if (certificado != null)
            {
                handler.ClientCertificateOptions = ClientCertificateOption.Manual;
                handler.ClientCertificates.Add(certificado);
            }
            using (var httpClient = new HttpClient(handler))
            {
                // Creates the PATCH verb by name and sends it through SendAsync, since this
                // HttpClient offers no dedicated PATCH helper.
                var method = new HttpMethod("PATCH");
                var httpContent = new StringContent(messageBody, encoding, mediaType);

                var url = DefineComunicacao(httpClient, parameter, urlAlternativa);
                if (string.IsNullOrEmpty(url))
                    return null;

                var httpRequestMessage =
                    new HttpRequestMessage(method, url)
                    {
                        Content = httpContent
                    };

                return httpClient.SendAsync(httpRequestMessage).Result;
            }
        }

        /// <summary>
        /// Configures the per-request client and returns the full URL: baseUrl (or
        /// baseUrl_Alternativa when urlAlternativa is true), then apiUrl, then parameter. For
        /// example, base "B", apiUrl "/itens" and parameter "?a=1" give "B/itens?a=1". Returns ""
        /// before touching any header when the alternate is requested but not set.
        /// </summary>
        private string DefineComunicacao(HttpClient httpClient, string parameter, bool urlAlternativa = false)
        {
            // Must run before the request is sent, because HttpClient refuses a timeout change
            // once it has started a request.
            httpClient.Timeout = TimeSpan.FromSeconds(timeOutSeconds);

            string url;

            if (!urlAlternativa)
            {
                url = string.Format("{0}{1}", baseUrl, apiUrl);
            }
            else
            {
                if (string.IsNullOrEmpty(baseUrl_Alternativa)) return string.Empty;

                url = string.Format("{0}{1}", baseUrl_Alternativa, apiUrl);
            }

            if (!string.IsNullOrEmpty(parameter)) url = string.Format("{0}{1}", url, parameter);

            // Headers are set on DefaultRequestHeaders of this short-lived client, so they apply
            // only to the request it sends.
            if (authenticationHeaderValue != null)
                httpClient.DefaultRequestHeaders.Authorization = authenticationHeaderValue;

            // A set session user is always sent under the header name "session".
            if (!string.IsNullOrEmpty(sessionUser)) httpClient.DefaultRequestHeaders.Add("session", sessionUser);

            if (parameterHeader != null)
            {
                if (parameterHeader.Count > 0)
                {
                    foreach (var item in parameterHeader)
                    {
                        // Add validates each header, so a content header such as Content-Type, or
                        // a malformed value, throws here; the retry wrapper then handles it like a
                        // send failure.
                        httpClient.DefaultRequestHeaders.Add(item.Name, item.Value);
                    }
                }
            }

            return url;
        }

        /// <summary>
        /// Keys and values are URL-encoded. Example: {a=1, b="x y"} gives "?a=1&amp;b=x%20y".
        /// Null or empty input gives "".
        /// </summary>
        private string MontaParametros(Dictionary<string, object> parameters)
        {
            string parameter = string.Empty;
            if (parameters != null)
            {
                foreach (var param in parameters)
                {
                    if (!string.IsNullOrEmpty(parameter)) parameter += "&";
                    // Convert.ToString turns a null value into an empty string, so {a=null} gives
                    // "?a=".
                    parameter += string.Format("{0}={1}", Uri.EscapeDataString(param.Key), Uri.EscapeDataString(Convert.ToString(param.Value)));
                }
            }

            if (!string.IsNullOrEmpty(parameter))
                parameter = string.Format("?{0}", parameter);

            return parameter;
        }

        /// <summary>
        /// Turns a response into either the body string or a RequestException, depending on the
        /// status code.
        /// </summary>
        private string TratarRetornoServidor(HttpResponseMessage response)
        {
            // Strips quotes and backslashes around the charset, e.g. "\"utf-8\"" becomes utf-8, so
            // ReadAsStringAsync can look up the encoding.
            if (response.Content.Headers.ContentType?.CharSet != null)
            {
                var charSet = response.Content.Headers.ContentType.CharSet.Trim('"', '\\');
                response.Content.Headers.ContentType.CharSet = charSet;
            }

            // The body is read before the status check so error bodies can be placed in the
            // exception message.
            var retorno = response.Content.ReadAsStringAsync().Result.ToString();

            // 200, 201, 202 and 204 count as success; a 204 normally yields an empty string.
            if ((response.StatusCode == HttpStatusCode.OK ||
                response.StatusCode == HttpStatusCode.Created ||
                response.StatusCode == HttpStatusCode.Accepted) ||
                response.StatusCode == HttpStatusCode.NoContent)
            {
                // With acceptedEncoding set, the body is read again as a stream and decompressed,
                // replacing the text read above.
                if (!string.IsNullOrEmpty(acceptedEncoding))
                    return RetornaConteudoDescompactado(response.Content.ReadAsStreamAsync().Result);
                else
                    return retorno;
            }

            // For any 5xx status, a 503 raises the fixed MensagemFalhaComunicacao, and the others
            // carry the body and the status.
            if (response.StatusCode >= HttpStatusCode.InternalServerError)
            {
                if (response.StatusCode == HttpStatusCode.ServiceUnavailable)
                    throw new RequestException(MensagemFalhaComunicacao);

                throw new RequestException(retorno, response.StatusCode);
            }

            // 207 Multi-Status: the body is read as RetornoApi, and the status of the last item in
            // Resultado decides. Items with codes 200 then 404 give 404 and the call throws, while
            // 404 then 200 returns the body.
            if (response.StatusCode == (HttpStatusCode)207)
            {
                var retornoBase = JsonHelper.DeserializeObject<RetornoApi>(retorno);

                // Stays 0 when Resultado is empty; 0 is not a success code, so an empty result
                // list throws.
                var httpStatusCode = (HttpStatusCode)0;
                if (retornoBase.Resultado.Count > 0)
                {
                    foreach (var item in retornoBase.Resultado)
                    {
                        httpStatusCode = (HttpStatusCode)item.Status.Codigo;
                    }
                }

                if (httpStatusCode == HttpStatusCode.OK ||
                    httpStatusCode == HttpStatusCode.Created ||
                    httpStatusCode == HttpStatusCode.Accepted ||
                    httpStatusCode == HttpStatusCode.NoContent)
                {
                    return retorno;
                }

                throw new RequestException(retorno, httpStatusCode);
            }

            // All other statuses (3xx, 4xx and the rest) throw. With an empty body, the status
            // name, e.g. "NotFound", becomes the message.
            if (string.IsNullOrEmpty(retorno))
                throw new RequestException(response.StatusCode.ToString(), response.StatusCode);

            throw new RequestException(retorno, response.StatusCode);
        }

        /// <summary>
        /// Always throws. It joins up to three levels of exception messages into one Exception,
        /// keeping the first inner exception as its cause.
        /// </summary>
        private void TratarExcecao(Exception ex)
        {
            var message = string.Empty;

            // This is the generic AggregateException message that .Result produces, in Portuguese
            // or English depending on the runtime language, so a network-error prefix is added.
            if (ex.Message.Contains("Um ou mais erros.") || ex.Message.Contains("One or more errors occurred.")) //The API did not respond
            {
                message = "Ocorreu um erro de conexão de rede.";
            }

            // No separator follows the prefix, giving e.g. "Ocorreu um erro de conexão de rede.One
            // or more errors occurred. - An error occurred while sending the request."; inner
            // messages are joined with " - ".
            message += ex.Message;

            if (ex.InnerException != null)
            {
                message += " - " + ex.InnerException.Message;
                if (ex.InnerException.InnerException != null)
                    message += " - " + ex.InnerException.InnerException.Message;
            }

            throw new Exception(message, ex.InnerException);
        }

        /// <summary>
        /// Decompresses the response stream according to acceptedEncoding and decodes the result as
        /// UTF-8 whatever the encoding field holds. Only "gzip" is handled; any other value throws.
        /// </summary>
        private string RetornaConteudoDescompactado(Stream conteudoCopactado)
        {
            switch (acceptedEncoding)
            {
                case "gzip":
                    using (var ms = new MemoryStream())
                    {
                        var decompressionStream = new GZipStream(conteudoCopactado, CompressionMode.Decompress);
                        decompressionStream.CopyTo(ms);

                        return Encoding.UTF8.GetString(ms.ToArray());
                    }

                default:
                    throw new Exception("Descompactação não implementada para a codificação informada.");
            }
        }
    }
}
