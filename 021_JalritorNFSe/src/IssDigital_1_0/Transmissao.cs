using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IssDigital_1_0;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.IssDigital_1_0
{
    /// <summary>
    /// 1)WEB SERVICES ISS DIGITAL
    /// from WSDL IssDigital 1.00
    /// </summary>

    internal class Transmissao
    {
        /// <summary>
        /// The certificate is kept but not used by these calls. Every request goes over a default
        /// BasicHttpBinding.
        /// </summary>
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;

        #region Métodos  para fazer a transmissao das notas

        /// <summary>
        /// One instance serves send, query and cancel. Each call reads its own URL from the service
        /// settings.
        /// </summary>
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        #endregion Métodos  para fazer a transmissao das notas

        #region Envia o Lote de RPS

        /// <summary>
        /// Envia o XML do lote de RPS ao webservice da prefeitura e retorna a resposta.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // A new client is built for each call and closed after it returns. If enviar throws,
            // Close is skipped and the channel is left open.
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            LoteRpsClient loteRpsClient = new LoteRpsClient(basicHttpBinding, endpointAddress);
            // The web service takes the whole request as one XML string and returns its reply as a
            // string.
            string ret = loteRpsClient.enviar(xmlDoc.InnerXml);
            loteRpsClient.Close();
            return ret;
        }

        #endregion Envia o Lote de RPS

        #region Consulta o Lote de RPS

        /// <summary>
        /// Envia o XML de consulta do lote ao webservice da prefeitura e retorna os dados daquele Lote.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            LoteRpsClient loteRpsClient = new LoteRpsClient(basicHttpBinding, endpointAddress);

            // Sends to URLConsultarLoteRPS, which is a separate setting from the send URL even
            // though the same client type is used.
            string ret = loteRpsClient.consultarLote(xmlDoc.InnerXml);
            loteRpsClient.Close();
            return ret;
        }

        #endregion Consulta o Lote de RPS

        #region Cancelar NFSe

        /// <summary>
        /// Envia o XML do cancelamento da NFSe ao webservice da prefeitura e retorna a resposta.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            LoteRpsClient loteRpsClient = new LoteRpsClient(basicHttpBinding, endpointAddress);
            // The cancellation XML is expected to be built and signed by the caller. It is sent
            // here as is.
            string ret = loteRpsClient.cancelar(xmlDoc.InnerXml);
            loteRpsClient.Close();
            return ret;
        }

        #endregion Cancelar NFSe
    }
}
