/*
 * Cancels an authorized CT-e by sending a cancellation event (type 110111) and writing the reply
 * back into the same CTe object. SolicitarCancelamento runs the sequence: GerarXml builds and
 * signs the event, CriarEnvelopeCancelamento places it in the SOAP template, and the envelope is
 * validated, saved and transmitted before ProcessarRetorno reads the reply. The CTe instance is
 * the shared state. XmlCancelamento and XmlRetCancelamento must be filled before ProcessarRetorno
 * runs, because a confirmed cancellation ends in ProcessarDocumentoParaCancelamento, which
 * rebuilds the distribution document from those two strings.
 */
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

using Evvavex.Util;
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.Schemas.CTe_4_00.eventoCTe_v4_00;
using Jalritor.CT_e.Schemas.CTe_4_00.evCancCTe_v4_00;
using Jalritor.CT_e.UtilCTe;

namespace Jalritor.CT_e.CancelamentoCTe_4_00
{
    public class CancelamentoCTe_4_00
    {

        #region Cancelamento
        /// <summary>
        /// Returns the same CTe it received. An exception at any step, including validation, an
        /// unknown UF or environment code or a transport failure, only sets Motivo to its message
        /// and leaves Situacao as it was.
        /// </summary>
        public CTe SolicitarCancelamento(CTe cte, string justificativa, X509Certificate2 certificado)
        {
            try
            {
                Patch_Arquivos patch = new Patch_Arquivos(null, cte.Path_Salvar);

                // Resolved first because GerarXml throws on an empty URL before building anything.
                string urlWebService = WebServiceURL_4_00.DefineURLEvento(cte);

                XmlDocument xmlCancelamento = GerarXml(cte, justificativa, certificado, urlWebService);
                XmlDocument xmlEnvio = CriarEnvelopeCancelamento(xmlCancelamento, cte.Ide_CodUFEmitente.ToString());

                ValidarXml_4_00.ValidarXMLCancelamento(xmlEnvio);

                XmlHelper xmlHelper = new XmlHelper();

                //Salvar o arquivo na pasta temporária
                xmlHelper.SalvarXML(xmlEnvio, cte.Ide_ChaveAcessoCTe, patch.Cancelamento_Envio, Tipo_Prefixo_Arquivo_CTE.can_);

                // Stored before transmission because ProcessarDocumentoParaCancelamento later
                // reparses this string to pull out the signed eventoCTe.
                cte.XmlCancelamento = xmlEnvio.InnerXml;

                Transmissao transmissao = new Transmissao();
                XmlDocument xmlRetorno = transmissao.TransmitirCTE(xmlEnvio, certificado, urlWebService);

                //Salvar o arquivo na pasta temporária
                xmlHelper.SalvarXML(xmlRetorno, cte.Ide_ChaveAcessoCTe, patch.Cancelamento_Retorno, Tipo_Prefixo_Arquivo_CTE.can_ret_);
                // Must also be set before ProcessarRetorno runs. The reply file is named key +
                // "-can-ret" + ".xml".
                cte.XmlRetCancelamento = xmlRetorno.InnerXml;
                //Retorno do Cancelamento
                ProcessarRetorno(cte, xmlRetorno, certificado);
            }
            catch (Exception ex)
            {
                //salvar o motivo da exceção
                cte.Motivo = ex.Message;
            }

            return cte;
        }

        /// <summary>
        /// stat starts at 3, the value shared by Denegado, Erro and Falha. It keeps that value,
        /// along with the fixed message, when the reply has no infEvento. Only the first infEvento
        /// is copied into its own document, so the lookups below stay inside it. cStat "135" gives
        /// Cancelado (4), and Motivo becomes "135 - " followed by xMotivo.
        /// </summary>
        public void ProcessarRetorno(CTe cte, XmlDocument xmlRetorno, X509Certificate2 certificado)
        {
            int stat = (int)SituacaoCTe.Denegado;
            string motivo = "Retorno do cancelamento não processado.";
            string _protocolo = null;
            //analisar o retorno
            System.Xml.XmlDocument xmlRetInfEvento = new XmlDocument();

            if (xmlRetorno.GetElementsByTagName("infEvento").Count > 0)
            {
                xmlRetInfEvento.LoadXml(xmlRetorno.GetElementsByTagName("infEvento")[0].OuterXml);
                string cStat = string.Empty;
                if (xmlRetInfEvento.GetElementsByTagName("cStat").Count > 0) cStat = xmlRetInfEvento.GetElementsByTagName("cStat")[0].InnerText;
                if (cStat.Equals("135"))
                    stat = (int)SituacaoCTe.Cancelado;
                string xMotivo = string.Empty;
                if (xmlRetInfEvento.GetElementsByTagName("xMotivo").Count > 0) xMotivo = xmlRetInfEvento.GetElementsByTagName("xMotivo")[0].InnerText;
                if (xmlRetInfEvento.GetElementsByTagName("nProt").Count > 0) _protocolo = xmlRetInfEvento.GetElementsByTagName("nProt")[0].InnerText;
                motivo = string.Format("{0} - {1}", cStat, xMotivo);

                //CONSULTA SITUAÇÃO
                //acessar situacao do CTe e setar seus dados
                if (cStat.Equals("631"))
                {
                    // On cStat 631 the outcome comes from a situation query instead. If the query
                    // finds a cancellation protocol, that protocol is used, Motivo is cleared and
                    // the status becomes Cancelado. Otherwise the query's Motivo is appended on a
                    // new line after "631 - xMotivo".
                    CTe cteCancelado = new ConsultaCTe().ConsultaSituacaoCTe(cte, certificado);
                    if (!string.IsNullOrWhiteSpace(cteCancelado.ProtocoloCancelameto))
                    {
                        motivo = "";
                        stat = (int)SituacaoCTe.Cancelado;
                        _protocolo = cteCancelado.ProtocoloCancelameto;
                    }
                    else
                    {
                        motivo = motivo + Environment.NewLine + cteCancelado.Motivo;
                    }
                }
            }


            // All three fields are overwritten on every call, so a reply without nProt sets
            // ProtocoloCancelameto to null.
            cte.Situacao = stat;
            cte.Motivo = motivo;
            cte.ProtocoloCancelameto = _protocolo;

            // Both conditions are required. A 135 reply that carried no nProt still ends as
            // Cancelado but skips building the distribution document.
            if ((cte.Situacao == (int)SituacaoCTe.Cancelado) && (!string.IsNullOrEmpty(cte.ProtocoloCancelameto)))
            {
                ProcessarDocumentoParaCancelamento(cte);
            }

        }
        /// <summary>
        /// Changes the document passed in: its first child is removed, and the remaining markup
        /// becomes the content of cteDadosMsg. The caller's document must therefore start with a
        /// node that can be dropped, such as the XML declaration. A template without cteDadosMsg is
        /// returned empty of the event.
        /// </summary>
        public XmlDocument CriarEnvelopeCancelamento(XmlDocument xml, string codUF)
        {
            // Count() counts the characters of the template string, so this only rejects an empty
            // template.
            if (SOAP_Envelopes.CTeRecepcaoEventoV4.Count() == 0)
                throw new Exception("O envelope SOAP do Cancelamento CT-e de envio não foi localizado");

            XmlDocument xmlSoapRecepcaoEvento = new XmlDocument();
            xmlSoapRecepcaoEvento.LoadXml(SOAP_Envelopes.CTeRecepcaoEventoV4);

            if (xmlSoapRecepcaoEvento.GetElementsByTagName("cteDadosMsg").Count > 0)
            {
                XmlNode cteDadosMsg = xmlSoapRecepcaoEvento.GetElementsByTagName("cteDadosMsg")[0];
                xml.RemoveChild(xml.FirstChild);
                cteDadosMsg.InnerXml = xml.InnerXml;
            }

            return xmlSoapRecepcaoEvento;
        }

        private XmlDocument GerarXml(CTe cte, string justificativa, X509Certificate2 certificado, string url)
        {
            if (url == "")
            {
                throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
            }

            if (cte.Ide_ChaveAcessoCTe.Length != 44) throw new Exception("Chave de acesso inválida.");

            #region evento

            Schemas.CTe_4_00.eventoCTe_v4_00.TEvento evento = new Schemas.CTe_4_00.eventoCTe_v4_00.TEvento();
            evento.versao = "4.00";

            #region infEvento

            Schemas.CTe_4_00.eventoCTe_v4_00.TEventoInfEvento infEvento = evento.infEvento = new Schemas.CTe_4_00.eventoCTe_v4_00.TEventoInfEvento();
            // Id is "ID" + event type + key + sequence padded to three digits. With sequence "1"
            // that is "ID110111", the 44-character key and "001", 55 characters in all, while
            // nSeqEvento keeps "1".
            string Id = string.Format("ID{0}{1}{2}", "110111", cte.Ide_ChaveAcessoCTe, cte.NumeroSequenciaEvento.PadLeft(3, '0'));
            infEvento.Id = Id;

            // UF and environment codes map to schema enum members by name, for example 35 becomes
            // "Item35". A code without a matching member makes Enum.Parse throw.
            string cOrgaoIBGE = string.Format("Item{0}", cte.Ide_CodUFEmitente);
            infEvento.cOrgao = (Schemas.CTe_4_00.eventoCTe_v4_00.TCOrgaoIBGE)Enum.Parse(typeof(Schemas.CTe_4_00.eventoCTe_v4_00.TCOrgaoIBGE), cOrgaoIBGE);

            string tpAmbiente = string.Format("Item{0}", cte.Ide_Ambiente);
            infEvento.tpAmb = (Schemas.CTe_4_00.eventoCTe_v4_00.TAmb)Enum.Parse(typeof(Schemas.CTe_4_00.eventoCTe_v4_00.TAmb), tpAmbiente);


            // A non-empty CNPJ wins and is left-padded to 14 digits. Otherwise the CPF is padded
            // to 11, and a null CPF throws here.
            if (!string.IsNullOrEmpty(cte.Emit_CNPJ))
            {
                infEvento.Item = cte.Emit_CNPJ.ToString().PadLeft(14, '0');
                infEvento.ItemElementName = ItemChoiceType.CNPJ;
            }
            else
            {
                infEvento.Item = cte.Emit_CPF.ToString().PadLeft(11, '0');
                infEvento.ItemElementName = ItemChoiceType.CPF;
            }


            infEvento.chCTe = cte.Ide_ChaveAcessoCTe;

            // Any minus in FusoHorario is stripped and a single one is written before it, so
            // "-03:00" and "03:00" both give a timestamp ending in "-03:00".
            string dhEvento = string.Format("{0}-{1}", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"), cte.FusoHorario.Replace("-", string.Empty));
            infEvento.dhEvento = dhEvento;

            infEvento.tpEvento = "110111";
            infEvento.nSeqEvento = cte.NumeroSequenciaEvento;
            #endregion

            #region detEvento

            Schemas.CTe_4_00.eventoCTe_v4_00.TEventoInfEventoDetEvento detEvento = infEvento.detEvento = new Schemas.CTe_4_00.eventoCTe_v4_00.TEventoInfEventoDetEvento();
            detEvento.versaoEvento = "4.00";

            #region evCancCTe

            evCancCTe evCancCTe = new evCancCTe();

            evCancCTe.descEvento = evCancCTeDescEvento.Cancelamento;

            evCancCTe.nProt = cte.Protocolo;

            justificativa = TextoHelper.SubstituiCaracteresHTML(justificativa);
            justificativa = justificativa.Trim();
            if (string.IsNullOrEmpty(justificativa)) justificativa = string.Format("Cancelamento do CTe {0}", cte.Ide_ChaveAcessoCTe);
            evCancCTe.xJust = justificativa;

            System.Xml.XmlDocument xmlEvCancCTe = Serializacao.Serializar(evCancCTe, "http://www.portalfiscal.inf.br/cte");

            #region Remoção do xml version no body do xml

            // Dropping the declaration leaves InnerXml as just the evCancCTe element, ready to
            // become the content of detEvento.
            var nodesToRemove = xmlEvCancCTe.ChildNodes.OfType<XmlNode>().Where(x => x.NodeType == XmlNodeType.XmlDeclaration).ToList();
            nodesToRemove.ForEach(x => xmlEvCancCTe.RemoveChild(x));

            #endregion

            XmlDocument xmlEvento = Serializacao.Serializar(evento, "http://www.portalfiscal.inf.br/cte");
            // Replaces whatever the serializer wrote inside detEvento with the cancellation
            // element. This happens before signing, so the infEvento signature covers it.
            xmlEvento.GetElementsByTagName("detEvento")[0].InnerXml = xmlEvCancCTe.InnerXml;

            #endregion

            #endregion

            #endregion

            #region Gera XML
            // The signature is appended as the last child of eventoCTe. If no eventoCTe is found,
            // the indexer yields null and the signature is left unattached.
            XmlElement assinaturaXMLEnvEvt = AssinarXML.AssinarXmlCte(xmlEvento, "infEvento", certificado);

            XmlNode cte_cancelamentoV4 = xmlEvento.GetElementsByTagName("eventoCTe")[0];

            if (cte_cancelamentoV4 != null)
                cte_cancelamentoV4.AppendChild(assinaturaXMLEnvEvt);

            string strXml = xmlEvento.InnerXml;

            if (strXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            #endregion

            return xmlEvento;
        }

        /// <summary>
        /// Fills the template's eventoCTe with the inner markup of the first eventoCTe in the sent
        /// envelope, and its retEventoCTe with that of the first retEventoCTe in the reply. A
        /// source without the element leaves the matching template element empty.
        /// </summary>
        private static void ProcessarDocumentoParaCancelamento(CTe cte)
        {
            #region converter o cancelamento do documento para XML
            XmlDocument xmlCancCTeV1Sing = new XmlDocument();
            xmlCancCTeV1Sing.LoadXml(cte.XmlCancelamento);

            XmlDocument xmlCancCTeV1RetCanc = new XmlDocument();
            xmlCancCTeV1RetCanc.LoadXml(cte.XmlRetCancelamento);

            #endregion

            #region distribuicao
            XmlDocument delXML = new XmlDocument();
            delXML.LoadXml(SOAP_Envelopes.CTE_Cancelamento);

            if (delXML.GetElementsByTagName("eventoCTe").Count > 0)
            {
                string _eventoCTeV4 = string.Empty;

                if (xmlCancCTeV1Sing.GetElementsByTagName("eventoCTe").Count > 0)
                    _eventoCTeV4 = xmlCancCTeV1Sing.GetElementsByTagName("eventoCTe")[0].InnerXml;

                delXML.GetElementsByTagName("eventoCTe")[0].InnerXml = _eventoCTeV4;
            }

            if (delXML.GetElementsByTagName("retEventoCTe").Count > 0)
            {
                string _retEventoCTeV4 = string.Empty;
                if (xmlCancCTeV1RetCanc.GetElementsByTagName("retEventoCTe").Count > 0)
                    _retEventoCTeV4 = xmlCancCTeV1RetCanc.GetElementsByTagName("retEventoCTe")[0].InnerXml;
                delXML.GetElementsByTagName("retEventoCTe")[0].InnerXml = _retEventoCTeV4;
            }

            #endregion

            // When saving is on, XmlCancelamento is replaced by SalvarXML's return value and
            // XmlDistribuicao is untouched. Otherwise the combined XML goes to XmlDistribuicao and
            // XmlCancelamento keeps the sent envelope.
            if (cte.XmlSalvarAquivo)
            {
                Patch_Arquivos patch = new Patch_Arquivos(null, cte.Path_Salvar);
                XmlHelper xmlHelper = new XmlHelper();
                cte.XmlCancelamento = xmlHelper.SalvarXML(delXML, cte.Ide_ChaveAcessoCTe, patch.CTe_DistribuicaoCanceladas, Tipo_Prefixo_Arquivo_CTE.can_);
            }
            else
            {
                cte.XmlDistribuicao = delXML.InnerXml;
            }
        }

        #endregion
    }
}
