/*
 * Wraps the SOAP client generated for this provider's NFS-e web service. Each method opens a new
 * client over a default BasicHttpBinding, addressed to the URL that SIS_ServicoNFSe holds for that
 * operation. It passes an empty string as the first argument and the document's InnerXml as the
 * second, closes the client, and returns the reply as a string.
 */
using System.ServiceModel; 
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;
using Jalritor.NFS_e.Abase_2_01;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.Abase_2_01
{
    class Transmissao
    {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;


        /// <summary>
        /// Keeps the service configuration that selects the endpoint URL for each call.
        /// </summary>
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Sends a batch to URLRecepcionarLoteRPS.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient WS = new Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient(binding, endpoint);

            var result = WS.RecepcionarLoteRps("", xmlDoc.InnerXml);

            WS.Close();

            return result.ToString();
        }

        /// <summary>
        /// Used by the batch-status query; targets URLConsultarLoteRPS.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {    
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient WS = new Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient(binding, endpoint);

            var result = WS.ConsultaLoteRps("", xmlDoc.InnerXml);

            WS.Close();

            return result.ToString();
        }

        /// <summary>
        /// Used by the by-RPS query; targets URLConsultarNfsePorRPS.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);
            Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient WS = new Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient(binding, endpoint);

            string result = WS.ConsultaNfseRps("", xmlDoc.InnerXml);

            WS.Close();

            return result.ToString();
        }

        /// <summary>
        /// Sends a cancellation request to URLCancelarNfse.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient WS = new Jalritor.NFS_e.NFSe_Services_Abase_2_01.NFSeWSSoapClient(binding, endpoint);

            var result = WS.CancelaNfse("", xmlDoc.InnerXml);

            WS.Close();

            return result.ToString();
        }

    }
}
