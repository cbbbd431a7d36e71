/*
 * Cancels an authorized MDF-e by building a signed cancellation event, wrapping it in a SOAP
 * envelope, transmitting it and writing the reply back onto the same MDFe object.
 * SolicitarCamcelamento runs GerarXml, CriarEnvelopeCancelamento, the transmission and
 * ProcessarRetorno, in that order, and stores the sent and returned XML as XmlCancelamento and
 * XmlRetCancelamento. ProcessarRetorno needs both properties set, because an accepted cancellation
 * with a protocol leads to ProcessarDocumentoParaCancelamento, which reloads both. A 631 reply
 * triggers a situation query to recover the cancellation protocol.
 */
using System;
using Jalritor.MDF_e.Schemas.leiauteEventoMDFe_v3_00;
using Jalritor.MDF_e.UtilMDFe;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.MDF_e.Entidade;
using System.Linq;
using System.Net;

namespace Jalritor.MDF_e
{
    public class CancelamentoMDFe
    {

        /// <summary>
        /// Never throws. Any failure, such as an undefined state code in Enum.Parse or a
        /// transmission error, leaves the exception message in mdfe.Motivo while Situacao keeps its
        /// earlier value. The same instance is returned.
        /// </summary>
        public MDFe SolicitarCamcelamento(MDFe mdfe, string justificativa, X509Certificate2 certificado)
        {
            try
            {
                var patch = new Patch_Arquivos(null);
                string url = WebServiceURL.DefineURLEvento(mdfe);
                var xml = GerarXml(mdfe, justificativa, certificado, url);
                var xmlCompleto = CriarEnvelopeCancelamento(xml, mdfe.Ide_CodUFEmitente.ToString());
                XmlHelper helper = new XmlHelper();
                // The request is written to disk before transmitting, so a copy exists even when
                // TransmitirMDFe throws.
                helper.SalvarXML(xmlCompleto, mdfe.Ide_ChaveAcessoMDFe, patch.Cancelamento_Envio, Tipo_Prefixo_Arquivo_MDFE.can_);
                mdfe.XmlCancelamento = xmlCompleto.InnerXml;
                var transmissao = new Transmissao();
                var xmlRetorno = transmissao.TransmitirMDFe(xmlCompleto, certificado, url, null);
                helper.SalvarXML(xmlRetorno, mdfe.Ide_ChaveAcessoMDFe, patch.Cancelamento_Retorno, Tipo_Prefixo_Arquivo_MDFE.can_ret_);
                mdfe.XmlRetCancelamento = xmlRetorno.InnerXml;
                ProcessarRetorno(mdfe, xmlRetorno, certificado);
            }
            catch (Exception e)
            {
                mdfe.Motivo = e.Message;
            }
            return mdfe;
        }

        /// <summary>
        /// Starts from Rejeitado and a fixed message, kept when the reply has no infEvento. Only
        /// the first infEvento is read. cStat 135 gives Autorizado, and Motivo becomes "cStat -
        /// xMotivo", for example "135 - &lt;text&gt;". Other codes stay Rejeitado, except 631,
        /// which is resolved by a query. A 135 reply without nProt leaves the protocol null, so no
        /// combined document is built.
        /// </summary>
        public void ProcessarRetorno(MDFe mdfe, XmlDocument xmlRetorno, X509Certificate2 certificado)
        {
            int codStatus = (int)Tipo_Situacao_MDFe.Rejeitado;
            string motivo = "Retorno do cancelamento não processado.";
            string protocolo = null;
            var xmlRetEvento = new XmlDocument();
            if (xmlRetorno.GetElementsByTagName("infEvento").Count > 0)
            {
                xmlRetEvento.LoadXml(xmlRetorno.GetElementsByTagName("infEvento")[0].OuterXml);
                string cStat = string.Empty;
                if (xmlRetEvento.GetElementsByTagName("cStat").Count > 0)
                    cStat = xmlRetEvento.GetElementsByTagName("cStat")[0].InnerText;
                if (cStat.Equals("135"))
                    codStatus = (int)Tipo_Situacao_MDFe.Autorizado;
                string xMotivo = string.Empty;
                if (xmlRetEvento.GetElementsByTagName("xMotivo").Count > 0)
                    xMotivo = xmlRetEvento.GetElementsByTagName("xMotivo")[0].InnerText;
                if (xmlRetEvento.GetElementsByTagName("nProt").Count > 0)
                    protocolo = xmlRetEvento.GetElementsByTagName("nProt")[0].InnerText;
                motivo = string.Format("{0} - {1}", cStat, xMotivo);
                // Algumas vezes o retorno não informa o Numero do protcolo de Cancelamento 
                // Nesse caso foi criado o metodo de realizar cadastra consulta e o mesmo informa o codigo do cancelamento

                if (cStat.Equals("631"))
                {
                    // Only the query's ProtocoloCancelameto and Motivo are read. A non-blank
                    // protocol turns the result into Autorizado with an empty Motivo; otherwise
                    // the query's Motivo is added on a new line.
                    var mdfe2 = new ConsultaMDFe().ConsultaSituacaoMDFE(mdfe, certificado);

                    if (!string.IsNullOrWhiteSpace(mdfe2.ProtocoloCancelameto))
                    {
                        motivo = "";
                        codStatus = (int)Tipo_Situacao_MDFe.Autorizado;
                        protocolo = mdfe2.ProtocoloCancelameto;
                    }
                    else
                    {
                        motivo = motivo + Environment.NewLine + mdfe2.Motivo;
                    }
                        
                }
            }
            // Written on every path, so a value from an earlier call is overwritten, and
            // ProtocoloCancelameto may be set to null.
            mdfe.Situacao = codStatus;
            mdfe.Motivo = motivo;
            mdfe.ProtocoloCancelameto = protocolo;
            // Processa o xml para Guardar em NFE
            if (mdfe.Situacao == (int)Tipo_Situacao_MDFe.Autorizado && !string.IsNullOrEmpty(mdfe.ProtocoloCancelameto))
                ProcessarDocumentoParaCancelamento(mdfe);
        }

        /// <summary>
        /// Count() on the template string counts its characters, so only an empty template throws.
        /// A template without cUF or mdfeDadosMsg is returned with those parts unfilled.
        /// </summary>
        public XmlDocument CriarEnvelopeCancelamento(XmlDocument xml, string codUF)
        {
            if (SOAP_Envelopes.SOAP_Cancelamento_v3_00.Count() == 0)
                throw new Exception("O envelope SOAP do Cancelamento MDF-e de envio não foi localizado");
            var xmlEnvelope = new XmlDocument();
            xmlEnvelope.LoadXml(SOAP_Envelopes.SOAP_Cancelamento_v3_00);
            if (xmlEnvelope.GetElementsByTagName("cUF").Count > 0)
            {
                var cUF = xmlEnvelope.GetElementsByTagName("cUF")[0];
                cUF.InnerText = codUF;
            }
            if (xmlEnvelope.GetElementsByTagName("mdfeDadosMsg").Count > 0)
            {
                var xmlMDFe = xmlEnvelope.GetElementsByTagName("mdfeDadosMsg")[0];
                // Removes the first child node of the passed document itself, which changes the
                // caller's XmlDocument.
                xml.RemoveChild(xml.FirstChild);
                xmlMDFe.InnerXml = xml.InnerXml;
            }
            return xmlEnvelope;
        }

        private XmlDocument GerarXml(MDFe mdfe, string justificativa, X509Certificate2 certificado, string url)
        {

            if (url == "")
            {
                throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
            }

            var evento = new TEvento();
            evento.versao = "3.00";
            var infEvento = evento.infEvento = new TEventoInfEvento();
            string ChaveMDFE = mdfe.Ide_ChaveAcessoMDFe;
            // Joins "ID", event type 110111, the access key and sequence 01. These must match
            // tpEvento and nSeqEvento set below.
            var id = string.Format("ID{0}{1}{2}", "110111", ChaveMDFE, "01");
            infEvento.Id = id;
            // A state code of 35 becomes the member name "Item35". A value with no matching member
            // makes Enum.Parse throw.
            var orgao = string.Format("Item{0}", mdfe.Ide_CodUFEmitente);
            infEvento.cOrgao = (TCOrgaoIBGE)System.Enum.Parse(typeof(TCOrgaoIBGE), orgao);
            var tpAmb = string.Format("Item{0}", mdfe.Ide_Ambiente);
            infEvento.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), tpAmb);
            
            // An empty document counts as 0, and a non-numeric one makes Convert.ToDecimal throw.
            // CNPJ wins when both are positive. When neither is, no issuer identifier is set.
            decimal cpfUsar1 = mdfe.Emit_CPF == "" ? 0 : Convert.ToDecimal(mdfe.Emit_CPF);
            decimal cnpjUsar1 = mdfe.Emit_CNPJ == "" ? 0 : Convert.ToDecimal(mdfe.Emit_CNPJ);

            if(cnpjUsar1 > 0)
            {
                infEvento.ItemElementName = ItemChoiceType.CNPJ;
                infEvento.Item = mdfe.Emit_CNPJ.PadLeft(14, '0');
            }
            else if(cpfUsar1 > 0)
            {
                infEvento.ItemElementName = ItemChoiceType.CPF;
                infEvento.Item = mdfe.Emit_CPF.PadLeft(11, '0');
            }

            infEvento.chMDFe = ChaveMDFE;
            // Uses the local clock shifted by FusoHorarioHorasVariacao hours. The format always
            // writes a minus before FusoHorario with its own hyphens stripped, so "-03:00" and
            // "03:00" both give "-03:00".
            var data = DateTime.Now;
            if (mdfe.FusoHorarioHorasVariacao != 0)
                data = data.AddHours(mdfe.FusoHorarioHorasVariacao);
            infEvento.dhEvento = string.Format("{0}-{1}", data.ToString("yyyy-MM-ddTHH:mm:ss"), mdfe.FusoHorario.Replace("-", string.Empty));
            infEvento.tpEvento = "110111";
            infEvento.nSeqEvento = "1"; //Cada ID de evento deverá ser preenchida com um número seqüencial iniciado em 1, para um determinado tpEvento e respeitando a quantidade limite de ocorrência do evento. 
            //Exemplo: Se for permitido no máximo 200 CC-e para uma NF-e, onde deverá ser numerado de 1 a 200. Para a ID do cancelamento, o nSeqEvento deverá ser igual a 1.
            var detEvento = infEvento.detEvento = new TEventoInfEventoDetEvento();
            detEvento.versaoEvento = "3.00";
            var evCancMDFe = new Schemas.leiauteCancMDFe_v3_00.evCancMDFe();
            evCancMDFe.descEvento = Jalritor.MDF_e.Schemas.leiauteCancMDFe_v3_00.evCancMDFeDescEvento.Cancelamento;
            evCancMDFe.nProt = mdfe.Protocolo;

            // Special characters are removed first, then HTML entities are decoded. After
            // trimming, an empty text is replaced by a default naming the key, so xJust is never
            // empty.
            justificativa = WebUtility.HtmlDecode(new CaracteresEspeciais().RemoverCaracteresEspeciais(justificativa));
            justificativa = justificativa.Trim();

            if(string.IsNullOrEmpty(justificativa))
                justificativa = string.Format("Cancelamento do MDFe {0}", ChaveMDFE);
            
            evCancMDFe.xJust = justificativa;
            // The detail is serialized separately, and its root element goes into detEvento.Any,
            // so it is embedded as an element rather than as text.
            var xmlInformacoesSubstitutos = Serializacao.Serializar(evCancMDFe, "http://www.portalfiscal.inf.br/mdfe");
            if (xmlInformacoesSubstitutos.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerarl o xml do layout de cancelamento");
            detEvento.Any = xmlInformacoesSubstitutos.DocumentElement;
            var xml = Serializacao.Serializar(evento, "http://www.portalfiscal.inf.br/mdfe");
            // Signs infEvento and appends the signature to the first eventoMDFe element. If that
            // element is absent, the document is returned without it.
            var assinado = AssinarXML.AssinarXmlMdfe(xml, "infEvento", certificado);
            var n = xml.GetElementsByTagName("eventoMDFe")[0];
            if (n != null)
                n.AppendChild(assinado);
            var nova = xml.InnerXml;
            if (nova == string.Empty)
                throw new Exception("Não foi possível gerar o xml");
            return xml;
        }

        /// <summary>
        /// Fills the MDFe_Cancelamento template's eventoMDFe and retEventoMDFe with the inner XML
        /// of the first matching element from the sent and returned XML. A slot whose source lacks
        /// the element is left empty. LoadXml throws if either stored string is not valid XML.
        /// </summary>
        private static void ProcessarDocumentoParaCancelamento(MDFe mdfe)
        {
            var xmlEnvioCancelamento = new XmlDocument();
            xmlEnvioCancelamento.LoadXml(mdfe.XmlCancelamento);
            var xmlRetornoCancelamento = new XmlDocument();
            xmlRetornoCancelamento.LoadXml(mdfe.XmlRetCancelamento);
            var xmlMDFe = new XmlDocument();
            xmlMDFe.LoadXml(SOAP_Envelopes.MDFe_Cancelamento);

            //eventoMDFe = Pedido de Cancelamento enviado
            if (xmlMDFe.GetElementsByTagName("eventoMDFe").Count > 0)
            {
                var nMDFe = string.Empty;
                if (xmlEnvioCancelamento.GetElementsByTagName("eventoMDFe").Count > 0)
                    nMDFe = xmlEnvioCancelamento.GetElementsByTagName("eventoMDFe")[0].InnerXml;
                xmlMDFe.GetElementsByTagName("eventoMDFe")[0].InnerXml = nMDFe;
            }
            // retEventoMDFe = mensagem com o resultado do cancelamento
            if (xmlMDFe.GetElementsByTagName("retEventoMDFe").Count > 0)
            {
                var nRetMDFe = string.Empty;
                if (xmlRetornoCancelamento.GetElementsByTagName("retEventoMDFe").Count > 0)
                    nRetMDFe = xmlRetornoCancelamento.GetElementsByTagName("retEventoMDFe")[0].InnerXml;
                xmlMDFe.GetElementsByTagName("retEventoMDFe")[0].InnerXml = nRetMDFe;
            }
            
            // When saving to disk, SalvarXML's return value replaces XmlCancelamento. Otherwise
            // the combined XML goes into XmlDistribuicao.
            if (mdfe.XmlSalvarAquivo)
            {
                var patch = new Patch_Arquivos(null);
                var helper = new XmlHelper();
                mdfe.XmlCancelamento = helper.SalvarXML(xmlMDFe, mdfe.Ide_ChaveAcessoMDFe, patch.MDFe_DistribuicaoCencaladas, Tipo_Prefixo_Arquivo_MDFE.can_);
            }
            else
            {
                mdfe.XmlDistribuicao = xmlMDFe.InnerXml;
            }
        }
        
    }
}
