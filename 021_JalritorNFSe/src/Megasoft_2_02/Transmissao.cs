/*
 * Calls the municipal web service over a BasicHttpBinding with transport security and a client
 * certificate. Each call forces TLS 1.2, builds its own binding and client for a configured URL
 * and sends the fixed header plus the document's InnerXml. It then closes the client and returns
 * the raw response string, which ConsultasNFSe parses.
 */
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.Megasoft_2_02
{
    class Transmissao
    {
        /// <summary>
        /// Set as the client credential on every call.
        /// </summary>
        X509Certificate2 _certificado;
        SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// The header is a constant string with version 1.00, passed as the first argument of each
        /// operation.
        /// </summary>
        private string GeraCabecalho()
        {
            //Cabeçalho
            string cabecalho = string.Empty;
            cabecalho = @"<cabecalho xmlns=""http://megasoftarrecadanet.com.br/xsd/nfse_v01.xsd"" versao=""1.00"">";
            cabecalho += "  <versaoDados>1.00</versaoDados>";
            cabecalho += "</cabecalho>";

            return cabecalho;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            //Configura estrutura e protocolo do certificado
            var bindingAmbiente = new BasicHttpBinding();

            // ServicePointManager is process-wide, so this also changes the protocol for other
            // HTTP connections in the same process.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            bindingAmbiente.Security.Mode = BasicHttpSecurityMode.Transport;
            // Transport mode needs an https endpoint, and the server authenticates the client by
            // _certificado.
            bindingAmbiente.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            var endPointAmbiente = new EndpointAddress(@_servicoNFSe.URLRecepcionarLoteRPS);

            var cliente = new NFSe_Services_Megasoft_2_02.nfseClient(bindingAmbiente, endPointAmbiente);

            cliente.ClientCredentials.ClientCertificate.Certificate = _certificado;
            // The document is sent as a string, not as an XML node.
            var response = cliente.GerarNfse(GeraCabecalho(), xmlDoc.InnerXml);

            cliente.Close();

            return response;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            //Configura estrutura e protocolo do certificado
            var bindingAmbiente = new BasicHttpBinding();

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            bindingAmbiente.Security.Mode = BasicHttpSecurityMode.Transport;
            bindingAmbiente.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            // Same setup as EnviarLoteRpsEnvio, but it targets the query-by-RPS URL and calls
            // ConsultarNfsePorRps.
            var endPointAmbiente = new EndpointAddress(@_servicoNFSe.URLConsultarNfsePorRPS);

            var cliente = new NFSe_Services_Megasoft_2_02.nfseClient(bindingAmbiente, endPointAmbiente);

            cliente.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var response = cliente.ConsultarNfsePorRps(GeraCabecalho(), xmlDoc.InnerXml);

            cliente.Close();

            return response;
        }
    }
}
