/*
 * Sends signed NFS-e XML documents to the WebISS 2.02 SOAP service over HTTPS with
 * client-certificate authentication. Each operation builds its own BasicHttpBinding and
 * NfseWSServiceSoapClient for the URL of that operation taken from the SIS_ServicoNFSe given to
 * the constructor. It attaches the stored certificate and passes the GeraCabecalho header with the
 * document's InnerXml. The raw response string is returned unparsed for the caller to interpret.
 */
using Evvavex.Serialization;
using Jalritor.NFS_e.NFSe_Services_WebISS_2_02;
using Jalritor.NFS_e.WebISS_2_02.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Threading;
using System.Xml;

namespace Jalritor.NFS_e.WebISS_2_02
{
    class Transmissao
    {
        /// <summary>
        /// Client certificate presented in the TLS handshake; the same instance is attached to
        /// every new client.
        /// </summary>
        X509Certificate2 _certificado;
        /// <summary>
        /// Read only for its per-operation endpoint URLs.
        /// </summary>
        SIS_ServicoNFSe _servicoNFSe;
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }
        /// <summary>
        /// Builds the cabecalho argument sent with every operation, declaring version 2.02 both as
        /// an attribute and in versaoDados; it matches the versao the caller writes into the lote.
        /// </summary>
        private string GeraCabecalho()
        {
            string xmlCabecalho = string.Empty;
            xmlCabecalho += "<cabecalho xmlns=\"http://www.abrasf.org.br/nfse.xsd\" xmlns:dsig=\"http://www.w3.org/2000/09/xmldsig#\" versao=\"2.02\">";
            xmlCabecalho += "    <versaoDados>2.02</versaoDados>";
            xmlCabecalho += "</cabecalho>";

            return xmlCabecalho;
        }
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {

            //Criando a conexao
            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();

            // This is a process-wide setting, so every later ServicePointManager connection in the
            // process is limited to TLS 1.2, not just this client.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            // Transport mode runs the call over HTTPS, and the Certificate credential type makes
            // the service authenticate the client certificate set below.
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            //Definindo o endereco do Webservice
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            //Criando o "Cliente"
            NfseWSServiceSoapClient wsNfse = new NfseWSServiceSoapClient(binding, endpoint);
            // Set before the first call, since the channel opens with these credentials.
            wsNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = GeraCabecalho();

            // The document travels as text from InnerXml, so a signature added beforehand is sent
            // exactly as serialized.
            string retorno = wsNfse.RecepcionarLoteRps(cabecalho, xmlDoc.InnerXml);
            wsNfse.Close();
            // Holds the calling thread for 8 seconds after the answer has already arrived, so
            // every operation takes at least that long.
            Thread.Sleep(8000);

            return retorno;
        }
        /// <summary>
        /// Same connection steps as EnviarLoteRpsEnvio, aimed at the lot-situation URL and the
        /// ConsultarLoteRps operation.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {

            //Criando a conexao
            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            //Definindo o endereco do Webservice
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);

            //Criando o "Cliente"
            NfseWSServiceSoapClient wsNfse = new NfseWSServiceSoapClient(binding, endpoint);
            wsNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = GeraCabecalho();

            string xmlRetorno = wsNfse.ConsultarLoteRps(cabecalho, xmlDoc.InnerXml);
            wsNfse.Close();

            Thread.Sleep(8000);
            return xmlRetorno;
        }
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            //Criando a conexao
            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            //Definindo o endereco do Webservice
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            //Criando o "Cliente"
            NfseWSServiceSoapClient wsNfse = new NfseWSServiceSoapClient(binding, endpoint);
            wsNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = GeraCabecalho();

            string retorno = wsNfse.ConsultarNfsePorRps(cabecalho, xmlDoc.InnerXml);
            wsNfse.Close();

            Thread.Sleep(8000);
            return retorno;
        }
        /// <summary>
        /// Like the other operations, returns the CancelarNfse response text without checking it
        /// for errors.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {

            //Criando a conexao
            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            //Definindo o endereco do Webservice
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            //Criando o "Cliente"
            NfseWSServiceSoapClient wsNfse = new NfseWSServiceSoapClient(binding, endpoint);
            wsNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = GeraCabecalho();

            string retorno = wsNfse.CancelarNfse(cabecalho, xmlDoc.InnerXml);
            wsNfse.Close();

            Thread.Sleep(8000);
            return retorno;
        }
    }
}
