/*
 * Requests, renews and revokes the client certificate used for Itaú API calls. Issuing posts a
 * certificate signing request as plain text with the temporary token and no client certificate.
 * Renewal posts one with the transaction token and the current certificate, and revocation sends a
 * DELETE and reads a JSON message. Before sending, each call forces TLS 1.2 for the whole process
 * through ServicePointManager.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Itau.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using System;
using System.Collections.Generic;
using System.Net;
using Certificate = Jalritor.Integracoes.Bancos.Entidades.Certificado;

namespace Jalritor.Integracoes.Bancos.Itau
{
    class Certificado
    {
        public Configuracao configuracao { get; private set; }
        public Certificado(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// The raw response body is returned as the certificate text, without being parsed or
        /// checked.
        /// </summary>
        public Certificate GerarCertificado(string certificateSignRequest)
        {

            Certificate retorno = new Entidades.Certificado();

            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            ParameterHeader parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Authorization";
            // Uses TokenTemporario rather than the transaction key, and attaches no client
            // certificate, unlike renewal and revocation.
            parameterHeader.Value = "Bearer " + configuracao.TokenTemporario;
            parameterHeaders.Add(parameterHeader);


            Comunicacao comunicacao = new Comunicacao(configuracao.URLAPICertificado, "/solicitacao", "");
            comunicacao.asParameterHeader(parameterHeaders);
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // Efetua o post em requisição assincrona
            string response = comunicacao.asMediaType("text/plain").PostJsonAsync(certificateSignRequest);
            retorno.certificado = response;

            return retorno;
        }

        /// <summary>
        /// The request carries both the transaction key and the current certificate, so both must
        /// be valid in configuracao.
        /// </summary>
        public Certificate RenovarCertificado(string certificateSignRequest)
        {

            Certificate retorno = new Entidades.Certificado();

            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            ParameterHeader parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Authorization";
            parameterHeader.Value = "Bearer " + configuracao.Autenticacao.ChaveTransacao;
            parameterHeaders.Add(parameterHeader);


            Comunicacao comunicacao = new Comunicacao(configuracao.URLAPICertificado, "/renovacao", "");
            comunicacao.asParameterHeader(parameterHeaders);
            comunicacao.asCertificado(configuracao.Certificado);
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // Efetua o post em requisição assincrona
            string response = comunicacao.asMediaType("text/plain").PostJsonAsync(certificateSignRequest);
            retorno.certificado = response;

            return retorno;
        }

        /// <summary>
        /// Only the mensagem field of the JSON response is returned. The certificado field of the
        /// result stays unset.
        /// </summary>
        public Certificate RevogarCertificado()
        {
            Certificate retorno = new Entidades.Certificado();
            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            ParameterHeader parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Authorization";
            parameterHeader.Value = "Bearer " + configuracao.Autenticacao.ChaveTransacao;
            parameterHeaders.Add(parameterHeader);
            string url = configuracao.URLAPIRevogacaoCertificado;

            // Adds a trailing slash when missing, so the application key below becomes the last
            // path segment. For an empty URL, LastIndexOf gives -1, which equals Length - 1, so
            // nothing is added.
            if (!url.LastIndexOf("/").Equals(url.Length - 1))
            {
                url = url + "/";
            }
            // The DeveloperApplicationKey is passed as the route appended to the URL.
            Comunicacao comunicacao = new Comunicacao(url, configuracao.DeveloperApplicationKey, "");
            comunicacao.asCertificado(configuracao.Certificado);
            comunicacao.asParameterHeader(parameterHeaders);
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            string response = comunicacao.DeleteAsync();
            CertificadoResponse certificadoResponse = JsonHelper.DeserializeObject<CertificadoResponse>(response);

            retorno.mensagem = certificadoResponse.mensagem;
            return retorno;
        }
    }
}
