/*
 * Sends prepared XML requests to the NFSe web service and returns its replies as strings. Each
 * operation builds a BasicHttpBinding and an endpoint from its own URL in SIS_ServicoNFSe, then
 * creates an NfesClient. It passes the fixed header from Cabecalho and the request document's
 * InnerXml as two strings, closes the client and returns the reply. Only the lot query raises the
 * binding's size limits.
 */
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_SpeedGov_1_0;
using Jalritor.NFS_e.UtilNfse;
using System.ServiceModel;
using Jalritor.NFS_e.SpeedGov_1_0.Serializacao.consultar_situacao_lote_rps_envio_v1;
using System.Xml.Serialization;


namespace Jalritor.NFS_e.SpeedGov_1_0
{
    class Transmissao
    {
        X509Certificate2 _certificado;
        SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// It returns the same header on every call, with version 1 in both the versao attribute
        /// and versaoDados.
        /// </summary>
        internal string Cabecalho()
        {
            string s = string.Empty;

            s = @"<p:cabecalho versao=""1"" xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" xmlns:p=""http://ws.speedgov.com.br/cabecalho_v1.xsd"" ";
            s += @" xmlns:p1=""http://ws.speedgov.com.br/tipos_v1.xsd"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" ";
            s += @" xsi:schemaLocation=""http://ws.speedgov.com.br/cabecalho_v1.xsd cabecalho_v1.xsd ""> ";
            s += @"      <versaoDados>1</versaoDados> ";
            s += @" </p:cabecalho> ";

            return s;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // This call and every other one except the lot query keep BasicHttpBinding's default
            // 65,536-byte limit on received messages.
            var listaBinding = new BasicHttpBinding();
            var listaEndpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            string cabecalho = Cabecalho();
            NfesClient client;
            client = new NfesClient(listaBinding, listaEndpoint);
            // InnerXml of an XmlDocument includes its XML declaration, so the whole document,
            // signature included when present, is sent as text.
            string retorno = client.RecepcionarLoteRps(cabecalho, xmlDoc.InnerXml);
            // The client is closed after the reply string has been received.
            client.Close();
            return retorno;
        }

        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            var listaBinding = new BasicHttpBinding();
            var listaEndpoint = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);

            string cabecalho = Cabecalho();
            NfesClient client;
            client = new NfesClient(listaBinding, listaEndpoint);
            // The reply is returned unparsed; ConsultasNFSe cleans and parses it.
            string retorno = client.ConsultarSituacaoLoteRps(cabecalho, xmlDoc.InnerXml);
            client.Close();
            return retorno;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            var listaBinding = new BasicHttpBinding();
            var listaEndpoint = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            string cabecalho = Cabecalho();
            NfesClient client;
            client = new NfesClient(listaBinding, listaEndpoint);
            // The URL comes from URLConsultarNfsePorRPS, separate from the lot URLs.
            string retorno = client.ConsultarNfsePorRps(cabecalho, xmlDoc.InnerXml);
            client.Close();
            return retorno;
        }

        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            var listaBinding = new BasicHttpBinding();
            // The message, buffer and reader quotas are raised to their maximums so that a large
            // lot reply is not rejected.
            listaBinding.MaxReceivedMessageSize = int.MaxValue;
            listaBinding.MaxBufferSize = int.MaxValue;
            listaBinding.ReaderQuotas = XmlDictionaryReaderQuotas.Max;
            var listaEndpoint = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            string cabecalho = Cabecalho();
            NfesClient client;
            client = new NfesClient(listaBinding, listaEndpoint);
            string retorno = client.ConsultarLoteRps(cabecalho, xmlDoc.InnerXml);
            client.Close();
            return retorno;
        }

        internal string Cancelar(XmlDocument xmlDoc)
        {
            var listaBinding = new BasicHttpBinding();
            var listaEndpoint = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            string cabecalho = Cabecalho();
            NfesClient client;
            client = new NfesClient(listaBinding, listaEndpoint);
            // The signed cancellation document from CancelarNFSe is sent to URLCancelarNfse with
            // the same header as the queries.
            string retorno = client.CancelarNfse(cabecalho, xmlDoc.InnerXml);
            client.Close();
            return retorno;
        }
    }
}
