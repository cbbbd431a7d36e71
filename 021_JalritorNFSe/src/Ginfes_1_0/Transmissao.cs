/*
 * Wraps the Ginfes web service operations used for NFS-e: sending an RPS batch, querying a batch,
 * querying a note by RPS, querying batch status, and cancelling. Every operation follows the same
 * path: build the version header XML, create a fresh certificate-authenticated client for the URL
 * configured for that operation, serialize the request object, pass the header and request bodies
 * as `InnerXml` strings, then load the returned string as XML and deserialize it into the matching
 * response type. The service configuration `_servicoNFSe` and the certificate `_certificado` come
 * from the base class. No call order is required between methods.
 */
using Jalritor.NFS_e.Ginfes_1_0.Serializacao;
using Jalritor.NFS_e.NFSe_Services_Ginfes_1_0;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using System.ServiceModel;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Serialization.Xml;
using System.Xml;
using System.Threading.Tasks;
using System;

namespace Jalritor.NFS_e.Ginfes_1_0
{
    internal sealed class Transmissao : TransmissaoNFSe
    {
        public Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado) : base(servicoNFSe, certificado)
        {

        }

        /// <summary>
        /// Sends a signed batch. The caller must already have signed `enviarLoteRpsEnvio`, because
        /// this method only serializes it and does not sign it.
        /// </summary>
        internal EnviarLoteRpsResposta RecepcionarLoteRps(EnviarLoteRpsEnvio enviarLoteRpsEnvio)
        {
            var cabecalho = GeraCabecalhoComunicacaoPrefeitura();
            var clientComunicacaoPrefeitura = MontaClientComunicaoPrefeitura(_servicoNFSe.URLRecepcionarLoteRPS);

            var nfseXml = XmlHelper.Serialize(enviarLoteRpsEnvio);

            // The service receives and returns plain strings, so the header and body go over as
            // their inner markup, and the answer comes back as raw XML text that must be parsed
            // before it can be deserialized.
            var respostaXml = clientComunicacaoPrefeitura.RecepcionarLoteRpsV3(cabecalho.InnerXml, nfseXml.InnerXml);

            var xmlMemoriaNFSeRetorno = XMLHelper.CarregarXmlMemoria(respostaXml, false);
            return XmlHelper.Deserialize<EnviarLoteRpsResposta>(xmlMemoriaNFSeRetorno);
        }

        internal ConsultarLoteRpsResposta ConsultarLoteRPS(ConsultarLoteRpsEnvio consultarLoteRpsEnvio)
        {
            // Blocks the calling thread for two seconds before each query is sent, and the two
            // query methods below do the same; this delay adds to every call's latency.
            Task.Delay(2000).Wait();

            var cabecalho = GeraCabecalhoComunicacaoPrefeitura();
            var clientComunicacaoPrefeitura = MontaClientComunicaoPrefeitura(_servicoNFSe.URLRecepcionarLoteRPS);

            var nfseXml = XmlHelper.Serialize(consultarLoteRpsEnvio);

            var respostaXml = clientComunicacaoPrefeitura.ConsultarLoteRpsV3(cabecalho.InnerXml, nfseXml.InnerXml);

            var xmlMemoriaNFSeRetorno = XMLHelper.CarregarXmlMemoria(respostaXml, false);
            return XmlHelper.Deserialize<ConsultarLoteRpsResposta>(xmlMemoriaNFSeRetorno);
        }

        internal ConsultarNfseRpsResposta ConsultarNFSeRps(ConsultarNfseRpsEnvio consultarNfseRpsEnvio)
        {
            Task.Delay(2000).Wait();

            var cabecalho = GeraCabecalhoComunicacaoPrefeitura();
            var clientComunicacaoPrefeitura = MontaClientComunicaoPrefeitura(_servicoNFSe.URLConsultarNfsePorRPS);

            var nfseXml = XmlHelper.Serialize(consultarNfseRpsEnvio);

            // This call uses the by-RPS endpoint and operation.
            var respostaXml = clientComunicacaoPrefeitura.ConsultarNfsePorRpsV3(cabecalho.InnerXml, nfseXml.InnerXml);

            // The response is renamed in its root element and schema location so that it matches
            // `ConsultarNfseRpsResposta` before deserialization. For example,
            // `<ConsultarNfseResposta ...>` becomes `<ConsultarNfseRpsResposta ...>`. Without the
            // rename, the text would not match the target type.
            respostaXml = respostaXml.Replace("ConsultarNfseResposta", "ConsultarNfseRpsResposta");
            respostaXml = respostaXml.Replace("servico_consultar_nfse_resposta_v03.xsd", "servico_consultar_nfse_rps_resposta_v03.xsd");

            var xmlMemoriaNFSeRetorno = XMLHelper.CarregarXmlMemoria(respostaXml, false);
            return XmlHelper.Deserialize<ConsultarNfseRpsResposta>(xmlMemoriaNFSeRetorno);
        }

        internal ConsultarSituacaoLoteRpsResposta ConsultarSituacaoLoteRPS(ConsultarSituacaoLoteRpsEnvio consultarNfseRpsEnvio)
        {

            Task.Delay(2000).Wait();
            var cabecalho = GeraCabecalhoComunicacaoPrefeitura();
            var clientComunicacaoPrefeitura = MontaClientComunicaoPrefeitura(_servicoNFSe.URLConsultarSituacaoLoteRPS);

            var nfseXml = XmlHelper.Serialize(consultarNfseRpsEnvio);

            var respostaXml = clientComunicacaoPrefeitura.ConsultarSituacaoLoteRpsV3(cabecalho.InnerXml, nfseXml.InnerXml);

            var xmlMemoriaNFSeRetorno = XMLHelper.CarregarXmlMemoria(respostaXml, false);
            return XmlHelper.Deserialize<ConsultarSituacaoLoteRpsResposta>(xmlMemoriaNFSeRetorno);
        }

        /// <summary>
        /// Unlike the query methods, cancellation and batch sending run with no delay.
        /// </summary>
        internal CancelarNfseResposta CancelarNfse(CancelarNfseEnvio cancelarNfseEnvio)
        {
            var cabecalho = GeraCabecalhoComunicacaoPrefeitura();
            var clientComunicacaoPrefeitura = MontaClientComunicaoPrefeitura(_servicoNFSe.URLCancelarNfse);

            var nfseXml = XmlHelper.Serialize(cancelarNfseEnvio);

            var respostaXml = clientComunicacaoPrefeitura.CancelarNfseV3(cabecalho.InnerXml, nfseXml.InnerXml);

            var xmlMemoriaNFSeRetorno = XMLHelper.CarregarXmlMemoria(respostaXml, false);
            return XmlHelper.Deserialize<CancelarNfseResposta>(xmlMemoriaNFSeRetorno);
        }

        /// <summary>
        /// Builds a new client per call. Transport security means HTTPS,
        /// with the certificate from the constructor presented as the transport client credential.
        /// </summary>
        private ServiceGinfesImplClient MontaClientComunicaoPrefeitura(string url)
        {
            BasicHttpBinding binding_basicHttp = new BasicHttpBinding();
            binding_basicHttp.Security.Mode = BasicHttpSecurityMode.Transport;
            binding_basicHttp.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endPointAddress_basicHttp;
            endPointAddress_basicHttp = new EndpointAddress(url);

            // Because a new client is created on each call, no connection state carries over
            // between operations.
            ServiceGinfesImplClient clientComunicacaoPrefeitura = new ServiceGinfesImplClient(binding_basicHttp, endPointAddress_basicHttp);
            clientComunicacaoPrefeitura.ClientCredentials.ClientCertificate.Certificate = _certificado;

            return clientComunicacaoPrefeitura;
        }

        private XmlDocument GeraCabecalhoComunicacaoPrefeitura()
        {
            // Both the layout version and the data version are fixed at "3", which matches the v03
            // schemas and the `...V3` operations called above.
            var cabecalho = new Cabecalho { versao = "3", versaoDados = "3" };
            var nameSpace = new System.Xml.Serialization.XmlSerializerNamespaces();
            nameSpace.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance");
            nameSpace.Add("ns2", "http://www.ginfes.com.br/cabecalho_v03.xsd");

            // The `xsi` and `ns2` prefixes are fixed here so that the header serializes with those
            // exact prefixes rather than generated ones.
            return XmlHelper.Serialize(cabecalho, nameSpace);
        }

    }
}
