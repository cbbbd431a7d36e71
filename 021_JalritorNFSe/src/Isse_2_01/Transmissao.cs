/*
 * Wraps the NFS-e web service client so that each of four operations (send a lote synchronously,
 * query a lote, query an NFS-e by RPS, cancel) becomes one blocking call that returns the raw
 * response text. Every method builds its own HTTPS binding that presents the client certificate,
 * points it at the URL for that operation taken from the service configuration, opens the client,
 * sends the document's InnerXml as a string and closes the client again. The certificate and the
 * configuration given to the constructor are the only shared state, and the methods can be called
 * in any order.
 */
using System.ServiceModel;
using System.Xml;

namespace Jalritor.NFS_e.Isse_2_01
{
    class Transmissao
    {
        /// <summary>
        /// Client certificate presented during the TLS handshake by every call of this instance.
        /// </summary>
        System.Security.Cryptography.X509Certificates.X509Certificate2 _certificado;
        /// <summary>
        /// Holds the per-operation endpoint URLs; each method reads a different URL property from
        /// it.
        /// </summary>
        Entidade.SIS_ServicoNFSe _servicoNFSe;

        #region NFSe Isse 2.01
        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe,
            System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();

            // ServicePointManager is process-wide, so this forces TLS 1.2 for every later HTTP
            // connection in the process, not just this client.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            // Transport mode requires an https URL; together with the certificate credential type,
            // the server authenticates the caller by the certificate assigned to the client below.
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            var cli = new NFSe_Services_Isse_2_01.NfseServicesPortClient(binding, endpoint);
            cli.ClientCredentials.ClientCertificate.Certificate = _certificado;
            cli.Open();
            // The call blocks until the service answers; the response is returned unparsed and
            // interpreted by the caller.
            var retorno = cli.EnviarLoteRpsSincrono(xmlDoc.InnerXml);
            cli.Close();

            return retorno;
        }

        /// <summary>
        /// Same steps as EnviarLoteRpsEnvio, but against URLConsultarLoteRPS and the
        /// ConsultarLoteRps operation.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc) {
            BasicHttpBinding binding = new BasicHttpBinding();

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            var cli = new NFSe_Services_Isse_2_01.NfseServicesPortClient(binding, endpoint);
            cli.ClientCredentials.ClientCertificate.Certificate = _certificado;
            cli.Open();
            var retorno = cli.ConsultarLoteRps(xmlDoc.InnerXml);
            cli.Close();

            return retorno;
        }

        /// <summary>
        /// Same steps, against URLConsultarNfsePorRPS and the ConsultarNfseRps operation.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);
            var cli = new NFSe_Services_Isse_2_01.NfseServicesPortClient(binding, endpoint);
            cli.ClientCredentials.ClientCertificate.Certificate = _certificado;
            cli.Open();
            var retorno = cli.ConsultarNfseRps(xmlDoc.InnerXml);
            cli.Close();

            return retorno;
        }

        /// <summary>
        /// Same steps, against URLCancelarNfse and the CancelarNfse operation.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc) {
            BasicHttpBinding binding = new BasicHttpBinding();

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            var cli = new NFSe_Services_Isse_2_01.NfseServicesPortClient(binding, endpoint);
            cli.ClientCredentials.ClientCertificate.Certificate = _certificado;
            cli.Open();
            var retorno = cli.CancelarNfse(xmlDoc.InnerXml);
            cli.Close();

            return retorno;
        }

        #endregion
    }
}
