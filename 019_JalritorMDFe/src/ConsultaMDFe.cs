/*
 * Queries the tax authority for the current state of one MDF-e by its access key and writes the
 * answer back onto the same MDFe object, which is also returned. The steps run in a fixed order:
 * pick the endpoint, serialize the query, wrap it in the SOAP envelope, transmit it with the
 * client certificate, then parse the reply. The reply sets the status code, the authorization,
 * closing and cancellation protocols, the dates and the message. Any exception along the way ends
 * the query and only overwrites Motivo, so fields set before the failure keep their values.
 */
using Jalritor.MDF_e.Entidade;
using Jalritor.MDF_e.Schemas.leiauteConsSitMDFe_v3_00;
using Jalritor.MDF_e.UtilMDFe;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.MDF_e
{
    public class ConsultaMDFe
    {
        public MDFe ConsultaSituacaoMDFE(MDFe mdfe, X509Certificate2 certificado)
        {
            try
            {
                // The URL depends only on Ide_Ambiente; GerarXml refuses an empty URL, so that
                // check runs before anything is sent.
                string url = WebServiceURL.DefineURLConsulta(mdfe);

                // Gera o Xml 
                XmlDocument xml = GerarXml(mdfe, url);

                // Cria o envelope SOAP e insere o xml da consulta dentro dele
                XmlDocument xmlCriado = CriarEnvelopeConsultaSituacao(xml, mdfe.Ide_CodUFEmitente.ToString());

                #region Transmissão MDF-e

                // Transmite o MDF-e para a sefaz
                Transmissao _transmissao = new Transmissao();
                XmlDocument xmlRetorno = _transmissao.TransmitirMDFe(xmlCriado, certificado, url);

                // Keeps the whole raw reply first, so it survives if parsing throws;
                // ProcessarRetorno later narrows it to the result element when that element
                // exists.
                mdfe.XmlRetConsulta = xmlRetorno.InnerXml;

                ProcessarRetorno(mdfe, xmlRetorno);

                #endregion Transmissão MDF-e
            }
            catch (Exception ex)
            {
                // Only the message changes here; Situacao, cStat and the protocols keep whatever
                // was set before the exception.
                mdfe.Motivo = "Erro: " + ex.Message;
            }

            return mdfe;
        }

        private void ProcessarRetorno(MDFe mdfe, XmlDocument xmlRetorno)
        {
            // A missing cStat leaves this empty, which later yields a Rejeitado status and a
            // message starting with " - ".
            string cStat = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            int situacao = (int)Tipo_Situacao_MDFe.Rejeitado;
            // Only the exact code "100" counts as authorized; every other code, or none at all, is
            // stored as Rejeitado.
            if (cStat.Equals("100"))
                situacao = (int)Tipo_Situacao_MDFe.Autorizado;

            string motivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                motivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            #region Protocolo de Autorização

            XmlDocument xmlProtMDFe = new XmlDocument();
            string protocolo = null;
            string DhRecbto = null;
            // The first protMDFe is copied into its own document so that the nProt search below
            // cannot pick up an nProt belonging to a closing or cancellation event elsewhere in
            // the reply.
            if (xmlRetorno.GetElementsByTagName("protMDFe").Count > 0)
            {
                XmlNode xmlNodeProt = xmlRetorno.GetElementsByTagName("protMDFe")[0];
                xmlProtMDFe.LoadXml(xmlNodeProt.OuterXml);

                if (xmlProtMDFe.GetElementsByTagName("nProt").Count > 0)
                    protocolo = xmlProtMDFe.GetElementsByTagName("nProt")[0].InnerText;

                if (xmlProtMDFe.GetElementsByTagName("dhRecbto").Count > 0)
                    DhRecbto = xmlProtMDFe.GetElementsByTagName("dhRecbto")[0].InnerText;
            }

            #endregion Protocolo de Autorização

            #region Protocolo de Cancelamento e Encerramento

            XmlDocument xmlProtCanc = new XmlDocument();
            string protocoloEncerramento = null;
            string dataEncerramento = null;
            string protocoloCancelamento = null;
            // Closing is checked first; if a reply holds both a closing and a cancellation event,
            // the cancellation is ignored.
            if (xmlRetorno.GetElementsByTagName("evEncMDFe").Count > 0)
            {
                XmlNode xmlProtEvento = xmlRetorno.GetElementsByTagName("evEncMDFe")[0];
                xmlProtCanc.LoadXml(xmlProtEvento.OuterXml);

                if (xmlProtCanc.GetElementsByTagName("nProt").Count > 0)
                    protocoloEncerramento = xmlProtCanc.GetElementsByTagName("nProt")[0].InnerText;

                if (xmlProtCanc.GetElementsByTagName("dtEnc").Count > 0)
                    dataEncerramento = xmlProtCanc.GetElementsByTagName("dtEnc")[0].InnerText;
            }
            else if (xmlRetorno.GetElementsByTagName("evCancMDFe").Count > 0)
            {
                XmlNode xmlProtEvento = xmlRetorno.GetElementsByTagName("evCancMDFe")[0];

                // Reusing xmlProtMDFe is harmless here: the authorization values were already
                // read, and LoadXml replaces the earlier content.
                xmlProtMDFe.LoadXml(xmlProtEvento.OuterXml);

                // The cancellation justification replaces the reply's xMotivo in the stored
                // message.
                if (xmlProtMDFe.GetElementsByTagName("xJust").Count > 0)
                    motivo = xmlProtMDFe.GetElementsByTagName("xJust")[0].InnerText;

                if (xmlProtMDFe.GetElementsByTagName("nProt").Count > 0)
                    protocoloCancelamento = xmlProtMDFe.GetElementsByTagName("nProt")[0].InnerText;
            }
            #endregion Protocolo de Cancelamento e Encerramento

            // For example, cStat "100" with reason "X" becomes "100 - X".
            string motivoAux = string.Format("{0} - {1}", cStat, motivo);
            #region Atribuição de dados

            // Autorização
            mdfe.cStat = cStat;
            mdfe.Protocolo = protocolo;
            mdfe.ProtocoloCancelameto = protocoloCancelamento;
            mdfe.Situacao = situacao;
            mdfe.Motivo = motivoAux;
            // When dhRecbto is missing or unparseable, TryParse fails and the current local time
            // is stored as the authorization time instead.
            DateTime DataRecbto = DateTime.TryParse(DhRecbto, out DataRecbto) ? DataRecbto : DateTime.Now;
            mdfe.DataHoraAutorizacao = Evvavex.Util.FormatHelper.DataHora(DataRecbto.ToString(), Evvavex.Util.FormatHelper.FormatHoraMinuto.HH_MM);

            // Encerrmento
            mdfe.ProtocoloEncerramento = protocoloEncerramento;
            // The same fallback applies here: without a parseable dtEnc, today's date is stored as
            // the closing date.
            DateTime DataEnc = DateTime.TryParse(dataEncerramento, out DataEnc) ? DataEnc : DateTime.Now;
            mdfe.DataEncerramento = Evvavex.Util.FormatHelper.Data(DataEnc.ToString(), Evvavex.Util.FormatHelper.FormatData.YYYY_MM_DD);

            // This overwrites the raw reply saved by the caller with just the inner XML of the
            // result element.
            if (xmlRetorno.GetElementsByTagName("mdfeConsultaMDFResult").Count > 0)
                mdfe.XmlRetConsulta = xmlRetorno.GetElementsByTagName("mdfeConsultaMDFResult")[0].InnerXml;

            #endregion Atribuição de dados

            // Distribution runs only when a sent XML exists, the status is authorized and a
            // protocol number was found; XmlSalvarAquivo is set before the call so the
            // distribution step sees it.
            if (mdfe.XmlEnvio != null)
            {
                if (situacao == (int)Tipo_Situacao_MDFe.Autorizado && !string.IsNullOrEmpty(protocolo))
                {
                    DistribuicaoMDFe distribuicao = new DistribuicaoMDFe();
                    mdfe.XmlSalvarAquivo = true;
                    distribuicao.ProcessarDocumentoParaDistribuicao(mdfe);
                }
            }
        }

        public XmlDocument CriarEnvelopeConsultaSituacao(XmlDocument xml, string codUF)
        {
            // Count() here counts the template's characters, so an empty template throws before
            // any parsing.
            if (SOAP_Envelopes.SOAP_ConsultaSituacao_v3_00.Count() == 0)
                throw new Exception("O envelope SOAP da Consulta Situação MDF-e de envio não foi localizado");

            XmlDocument XmlSOAPEnvelope = new XmlDocument();
            XmlSOAPEnvelope.LoadXml(SOAP_Envelopes.SOAP_ConsultaSituacao_v3_00);

            if (XmlSOAPEnvelope.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode xmlNodeServicos = XmlSOAPEnvelope.GetElementsByTagName("cUF")[0];
                xmlNodeServicos.InnerText = codUF;
            }

            if (XmlSOAPEnvelope.GetElementsByTagName("versaoDados").Count > 0)
            {
                XmlNode xmlNodeServicos = XmlSOAPEnvelope.GetElementsByTagName("versaoDados")[0];
                xmlNodeServicos.InnerText = "3.00";
            }

            if (XmlSOAPEnvelope.GetElementsByTagName("mdfeDadosMsg").Count > 0)
            {
                // Insere o xml da consulta na tag mdfeDadosMsg
                XmlNode xmlNodeServicos = XmlSOAPEnvelope.GetElementsByTagName("mdfeDadosMsg")[0];

                // Removes the query document's first child, which also changes the caller's
                // document. An XML declaration, if it leads the document, cannot sit inside an
                // element.
                xml.RemoveChild(xml.FirstChild);
                xmlNodeServicos.InnerXml = xml.InnerXml;
            }

            return XmlSOAPEnvelope;
        }

        /// <summary>
        /// Builds the consultation request from only the environment and the access key; version
        /// "3.00" matches the envelope's versaoDados.
        /// </summary>
        private XmlDocument GerarXml(MDFe mdfe, string url)
        {
            // Verificar se foi passado Url
            if (url == "")
            {
                // Only the empty string is caught here; a null URL passes this check.
                throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
            }

            TConsSitMDFe consSitMDFe = new TConsSitMDFe();
            string _ambiente = string.Format("Item{0}", mdfe.Ide_Ambiente);
            // Ide_Ambiente 1 becomes "Item1" and is parsed into TAmb; a value with no matching
            // member makes Enum.Parse throw, and the caller turns that into Motivo.
            consSitMDFe.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), _ambiente);
            consSitMDFe.versao = "3.00";
            consSitMDFe.chMDFe = mdfe.Ide_ChaveAcessoMDFe;

            // Transforma em Xml
            XmlDocument xmlRetorno = Serializacao.Serializar(consSitMDFe, "http://www.portalfiscal.inf.br/mdfe");

            // An empty serialization result stops the query before anything is transmitted.
            if (xmlRetorno.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xmlRetorno;
        }
    }
}
