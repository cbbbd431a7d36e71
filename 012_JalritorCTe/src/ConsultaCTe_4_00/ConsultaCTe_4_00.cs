/*
 * Queries the situation of one CT-e by its access key against the 4.00 consultation web service
 * and writes the answer back onto the same CTe object. ConsultaSituacaoCTe runs a fixed sequence:
 * it resolves the URL, serializes a TConsSitCTe request, wraps it in the SOAP envelope, validates
 * it, transmits it with the client certificate, and hands the reply to ProcessarRetorno.
 * ProcessarRetorno fills cStat, the protocol numbers, Situacao, Motivo and the authorization time
 * from the reply. A failure at any step is caught and becomes a Motivo text instead of an
 * exception.
 */
using Evvavex.Util;
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.Schemas.CTe_4_00.consSitCTe_v4_00;
using Jalritor.CT_e.UtilCTe;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.CT_e.ConsultaCTe_4_00
{
    public class ConsultaCTe_4_00
    {
        /// <summary>
        /// Returns the same instance it was given, after changing it. On failure only Motivo is
        /// set, so cStat, Situacao and the protocols keep whatever values they had before the call.
        /// </summary>
        public CTe ConsultaSituacaoCTe(CTe cte, X509Certificate2 certificado)
        {
            try
            {
                // The URL is resolved first because GerarXml refuses an empty URL before it builds
                // anything.
                var urlWebService = WebServiceURL_4_00.DefineURLConsulta(cte);
                var xmlEnvio = GerarXml(cte, urlWebService);

                var xml = CriarEnvelopeConsultaSituacao(xmlEnvio, cte.Ide_CodUFEmitente, cte.Ide_ModeloDocumento);
                // Validation runs on the whole envelope after wrapping. A schema failure throws
                // into the catch below, so nothing is transmitted.
                ValidarXml_4_00.ValidarXMLConsultaSituacao(xml);

                var transmissao = new Transmissao();
                var xmlRetorno = transmissao.TransmitirCTE(xml, certificado, urlWebService, null);

                // The raw reply is stored before parsing, so it is kept even if ProcessarRetorno
                // throws. ProcessarRetorno may later replace it with the inner
                // cteConsultaNF2Result content.
                cte.XmlRetConsulta = xmlRetorno.InnerXml;
                ProcessarRetorno(cte, xmlRetorno);
            }
            catch (Exception ex)
            {
                // Callers tell a local failure apart by this "Erro: " prefix, since no exception
                // reaches them.
                cte.Motivo = "Erro: " + ex.Message;
            }

            return cte;
        }

        /// <summary>
        /// Each lookup takes the first element with that tag anywhere in the reply. Document order
        /// therefore decides which cStat or xMotivo wins when nested groups repeat them.
        /// </summary>
        private void ProcessarRetorno(CTe cte, XmlDocument xmlRetorno)
        {
            //Retorno do Status do Ambiente
            string cStat = string.Empty;

            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            //Situação do CTe
            int _situacao = 3;
            // Only cStat 100, 110 or 205 give Situacao 2. Any other code, including a missing
            // cStat (empty string), leaves 3; for example "101" gives 3.
            if (cStat.Equals("100") || cStat.Equals("110") || cStat.Equals("205")) _situacao = 2;

            var _motivo = string.Empty;
            // This reply-level reason can be overwritten below by a cancellation reason.
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                _motivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            //Retorno do protCTe
            var pars = new XmlDocument();

            string _protocolo = null;
            string _dtRecbto = null;

            if (xmlRetorno.GetElementsByTagName("protCTe").Count > 0)
            {
                var protCTe = xmlRetorno.GetElementsByTagName("protCTe")[0];
                // protCTe is copied into its own document so that the nProt and dhRecbto searches
                // only see the elements inside it, not the same tags elsewhere in the reply. pars
                // is reused later, and each LoadXml replaces its content.
                pars.LoadXml(protCTe.OuterXml); //pega o XML do protCTe

                if (pars.GetElementsByTagName("nProt").Count > 0)
                    _protocolo = pars.GetElementsByTagName("nProt")[0].InnerText;
                if (pars.GetElementsByTagName("dhRecbto").Count > 0)
                    _dtRecbto = pars.GetElementsByTagName("dhRecbto")[0].InnerText;
            }

            // Protocolo Cancelamento
            string _protocoloCancelamento = null;

            // infCanc takes precedence over a cancellation event. In either branch the
            // cancellation text replaces _motivo and its nProt becomes the cancellation protocol.
            if (xmlRetorno.GetElementsByTagName("infCanc").Count > 0)
            {
                var infCanc = xmlRetorno.GetElementsByTagName("infCanc")[0];
                pars.LoadXml(infCanc.OuterXml);

                if (pars.GetElementsByTagName("xMotivo").Count > 0)
                    _motivo = pars.GetElementsByTagName("xMotivo")[0].InnerText;

                if (pars.GetElementsByTagName("nProt").Count > 0)
                    _protocoloCancelamento = pars.GetElementsByTagName("nProt")[0].InnerText;
            }
            else if (xmlRetorno.GetElementsByTagName("infEvento").Count > 0 && xmlRetorno.GetElementsByTagName("evCancCTe").Count > 0)
            {
                // The event branch needs both infEvento and evCancCTe. It reads the justification
                // xJust and the nProt found inside evCancCTe.
                var infCanc = xmlRetorno.GetElementsByTagName("evCancCTe")[0];
                pars.LoadXml(infCanc.OuterXml);

                if (pars.GetElementsByTagName("xJust").Count > 0)
                    _motivo = pars.GetElementsByTagName("xJust")[0].InnerText;

                if (pars.GetElementsByTagName("nProt").Count > 0)
                    _protocoloCancelamento = pars.GetElementsByTagName("nProt")[0].InnerText;
            }

            //Montando o Retorno do Webservice
            var motivo = string.Format("{0} - {1}", cStat, _motivo);
            cte.cStat = cStat;
            cte.Protocolo = _protocolo;
            cte.ProtocoloCancelameto = _protocoloCancelamento;
            cte.Situacao = _situacao;
            cte.Motivo = motivo;

            DateTime dtRecbto;
            // A missing dhRecbto (null) or an unparsable one makes TryParse fail, so the current
            // local time is used. A parsed timestamp carrying an offset is converted to local
            // time, then passed on as a culture-formatted string.
            cte.DataHoraAutorizacao = FormatHelper.DataHora(DateTime.TryParse(_dtRecbto, out dtRecbto) ? dtRecbto.ToString() : DateTime.Now.ToString(), FormatHelper.FormatHoraMinuto.Sem);

            // When the reply has this wrapper, its inner XML replaces the full reply stored
            // earlier.
            if (xmlRetorno.GetElementsByTagName("cteConsultaNF2Result").Count > 0)
                cte.XmlRetConsulta = xmlRetorno.GetElementsByTagName("cteConsultaNF2Result")[0].InnerXml;

            // Distribution runs only when the CTe carries sent XML, is in situation 2 and has an
            // authorization protocol.
            if (cte.XmlEnvio != null && _situacao == 2 && !string.IsNullOrEmpty(_protocolo))
            {
                var processarDocumentosCTe = new DistribuicaoCTe();
                processarDocumentosCTe.ProcessarDocumentoParaDistribuicao(cte);
            }
        }

        /// <summary>
        /// The request is modified in place: its first child is removed and the rest is copied into
        /// cteDadosMsg. This relies on that first child being the XML declaration, which cannot sit
        /// inside an element. Count() on the template string is an empty-string check. Without a
        /// cteDadosMsg node the template comes back unfilled.
        /// </summary>
        public XmlDocument CriarEnvelopeConsultaSituacao(XmlDocument xml, int codUF, string modeloDocumento)
        {
            if (SOAP_Envelopes.CTeConsultaV4.Count() == 0)
            {
                throw new Exception("O envelope SOAP da Consulta Situação CT-e de envio não foi localizado");
            }
            else
            {
                var arqNodes = new XmlDocument();
                arqNodes.LoadXml(SOAP_Envelopes.CTeConsultaV4);
                if (arqNodes.GetElementsByTagName("cteDadosMsg").Count > 0)
                {
                    var nodeEnvio = arqNodes.GetElementsByTagName("cteDadosMsg")[0];
                    xml.RemoveChild(xml.FirstChild);
                    nodeEnvio.InnerXml = xml.InnerXml;
                }
                return arqNodes;
            }
        }

        private XmlDocument GerarXml(CTe cte, string url)
        {
            // Only the empty string is rejected here; a null URL passes this check.
            if (url == "")
            {
                throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
            }

            var tConsSitCTe = new TConsSitCTe();

            // For example, Ide_Ambiente 2 becomes "Item2". A value with no matching enum member
            // makes Enum.Parse throw, which the caller's catch turns into Motivo.
            var itemAmbiente = string.Format("Item{0}", cte.Ide_Ambiente);
            tConsSitCTe.tpAmb = (EnvironmentType)Enum.Parse(typeof(EnvironmentType), itemAmbiente);

            tConsSitCTe.versao = "4.00";
            tConsSitCTe.chCTe = cte.Ide_ChaveAcessoCTe;

            var xml = Serializacao.Serializar<TConsSitCTe>(tConsSitCTe, "http://www.portalfiscal.inf.br/cte");
            // An empty serialization result is treated as failure rather than sent.
            if (xml.InnerXml == string.Empty)
            {
                throw new Exception("Não foi possível gerar o xml");
            }
            return xml;
        }
    }
}
