/*
 * Sends prepared XML documents to four SOAP operations of the municipal service, each at its own
 * URL from the SIS_ServicoNFSe record. Every call also carries the same fixed header. Each method
 * builds a default BasicHttpBinding and creates a generated client for that address. It passes the
 * document's InnerXml and the header as two strings, closes the client and returns the reply text
 * unparsed for the caller to interpret.
 */
using System.Xml;
using Jalritor.NFS_e.Entidade;
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.Tecnos_1_0
{
    internal class Transmissao
    {
        X509Certificate2 _certificado;
        SIS_ServicoNFSe _servicoNFSe;

        /// <summary>
        /// The service record is kept so each method can pick its own endpoint URL from it.
        /// </summary>
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Builds the header text sent with every request; its versao attribute and versaoDados
        /// element carry the same value.
        /// </summary>
        private string Cabecalho()
        {
            string cabecalho = string.Empty;
            cabecalho = "<?xml version=\"1.0\" encoding=\"utf-8\"?>";
            cabecalho += "      <cabecalho xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance \" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema \" versao=\"20.01\" xmlns=\"http://www.nfse-tecnos.com.br/nfse.xsd \">";
            cabecalho += "      <versaoDados>20.01</versaoDados>";
            cabecalho += "</cabecalho>";
            return cabecalho;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            string xmlCabecalho = Cabecalho();

            NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoapClient tecnos_Cliente = new NFSe_Services_Tecnos_1_0_EnvioLoteRPSSincrono.EnvioLoteRPSSincronoSoapClient(basicHttpBinding, endpointAddress);
            // The whole document, declaration included, travels as one string argument next to the
            // header, and the reply comes back as a string.
            string strRetorno = tecnos_Cliente.mEnvioLoteRPSSincrono(xmlDoc.InnerXml, xmlCabecalho);
            tecnos_Cliente.Close();

            return strRetorno;
        }

        /// <summary>
        /// Used by the RPS lookup; its reply is parsed by ProcessaRetorno_NFSePorRPS.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            string xmlCabecalho = Cabecalho();

            NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoapClient tecnos_Cliente = new NFSe_Services_Tecnos_1_0_ConsultaNFSePorRPS.ConsultaNFSePorRPSSoapClient(basicHttpBinding, endpointAddress);
            string strRetorno = tecnos_Cliente.mConsultaNFSePorRPS(xmlDoc.InnerXml, xmlCabecalho);
            tecnos_Cliente.Close();

            return strRetorno;
        }

        /// <summary>
        /// Used by the lot query; its reply is parsed by ProcessaRetorno_SituacaoLote.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            string xmlCabecalho = Cabecalho();

            NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoapClient tecnos_Cliente = new NFSe_Services_Tecnos_1_0_ConsultaLoteRPS.ConsultaLoteRPSSoapClient(basicHttpBinding, endpointAddress);
            string strRetorno = tecnos_Cliente.mConsultaLoteRPS(xmlDoc.InnerXml, xmlCabecalho);
            tecnos_Cliente.Close();

            return strRetorno;
        }

        /// <summary>
        /// Follows the same pattern against URLCancelarNfse.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            string xmlCabecalho = Cabecalho();

            NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoapClient tecnos_Cliente = new NFSe_Services_Tecnos_1_0_CancelamentoNFSe.CancelamentoNFSeSoapClient(basicHttpBinding, endpointAddress);
            string strRetorno = tecnos_Cliente.mCancelamentoNFSe(xmlDoc.InnerXml, xmlCabecalho);
            tecnos_Cliente.Close();

            return strRetorno;
        }
    }
}
