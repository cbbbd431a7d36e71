/*
 * Sends already-built request XML to the municipal web services over SOAP and returns the raw
 * response string. Each of the three methods builds a BasicHttpBinding with transport security and
 * certificate client credentials and points it at its own URL from the service configuration given
 * to the constructor. A tipopAmbiente of 1 selects the production client, and any other value
 * selects the homologation client. The certificate and configuration are set once per instance and
 * shared by every call, and the XML is sent as its InnerXml text.
 */
using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;
using Evvavex.Util;
using Nfse = Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_RecepcionarLoteRPS_Prod;
using NfseHom = Jalritor.NFS_e.NFSe_Services_IssOnline_4R_2_0_RecepcionarLoteRPS_Hom;

namespace Jalritor.NFS_e.IssOnline_4R_2_0
{
    class Transmissao
    {
        private X509Certificate2 _certificado;
        private Entidade.SIS_ServicoNFSe _servicoNFSe;

        /// <summary>
        /// Both references are stored as given and nothing is validated here, so a null
        /// configuration only fails when a method reads its URL.
        /// </summary>
        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            this._certificado = certificado;
            this._servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Metodo RecepcionarLoteRpsSincrono
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <param name="nfse"></param>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc, Entidade.CAD_NFSe nfse)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            // Transport mode makes WCF accept only https endpoint addresses, and the client
            // certificate is presented in the TLS handshake rather than inside the SOAP message.
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            string response = string.Empty;
            // Any value other than 1, including 0 or an unexpected code, falls to the homologation
            // branch below.
            if (nfse.tipopAmbiente == 1)
            {
                //Produção
                var _wsSync = new Nfse.RecepcionarLoteRpsSincronoSoapPortClient(binding, endpointAddress);
                // The certificate has to be on the client credentials before Execute opens the
                // channel.
                _wsSync.ClientCredentials.ClientCertificate.Certificate = _certificado;
                response = _wsSync.Execute(xmlDoc.InnerXml);
                _wsSync.Close();
            }
            else
            {
                //Homologação
                var _wsSync = new NfseHom.hRecepcionarLoteRpsSincronoSoapPortClient(binding, endpointAddress);
                _wsSync.ClientCredentials.ClientCertificate.Certificate = _certificado;
                response = _wsSync.Execute(xmlDoc.InnerXml);
                _wsSync.Close();
            }

            // Returned unparsed; TransmitirNFSe.ProcessaRetorno loads and interprets it.
            return response;
        }

        /// <summary>
        /// Metodo ConsultarNFSeRPS
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <param name="nfse"></param>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc, Entidade.CAD_NFSe nfse)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // Same binding and environment rule as EnviarLoteRpsEnvio, only the query-by-RPS URL
            // differs.
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            string response = string.Empty;
            if (nfse.tipopAmbiente == 1)
            {
                var _wsConsultaNFSeRPS = new NFSe_Services_IssOnline_4R_2_0_ConsultarNfsePorRps_Prod.ConsultarNfsePorRpsSoapPortClient(binding, endpointAddress);
                _wsConsultaNFSeRPS.ClientCredentials.ClientCertificate.Certificate = _certificado;
                response = _wsConsultaNFSeRPS.Execute(xmlDoc.InnerXml);
                _wsConsultaNFSeRPS.Close();
            }
            else
            {
                var _wsConsultaNFSeRPS = new NFSe_Services_IssOnline_4R_2_0_ConsultarNfsePorRps_Hom.hConsultarNfsePorRpsSoapPortClient(binding, endpointAddress);
                _wsConsultaNFSeRPS.ClientCredentials.ClientCertificate.Certificate = _certificado;
                response = _wsConsultaNFSeRPS.Execute(xmlDoc.InnerXml);
                _wsConsultaNFSeRPS.Close();
            }
            return response;
        }

        /// <summary>
        /// Método Cancelar
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <param name="nfse"></param>
        internal string Cancelar(XmlDocument xmlDoc, Entidade.CAD_NFSe nfse)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // The document is sent exactly as received; any signing must already have been done by
            // the caller.
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            string response = string.Empty;
            if (nfse.tipopAmbiente == 1)
            {
                var _wsCancelarNFSe = new NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Prod.CancelarNfseSoapPortClient(binding, endpointAddress);
                _wsCancelarNFSe.ClientCredentials.ClientCertificate.Certificate = _certificado;
                response = _wsCancelarNFSe.Execute(xmlDoc.InnerXml);
                _wsCancelarNFSe.Close();
            }
            else
            {
                var _wsCancelarNFSe = new NFSe_Services_IssOnline_4R_2_0_CancelarNfse_Hom.hCancelarNfseSoapPortClient(binding, endpointAddress);
                _wsCancelarNFSe.ClientCredentials.ClientCertificate.Certificate = _certificado;
                response = _wsCancelarNFSe.Execute(xmlDoc.InnerXml);
                _wsCancelarNFSe.Close();
            }

            return response;
        }
    }
}
