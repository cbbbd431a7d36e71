/*
 * Builds, signs and sends a closing event (type 110112) for an MDF-e, then records the outcome on
 * the same MDFe object. SolicitarEncerramento drives the flow. It resolves the event URL and has
 * GerarXml serialize and sign the event. CriarEnvelopeEncerramento wraps the event in the SOAP
 * template. The request is saved, transmitted and its response saved before ProcessarRetorno reads
 * it. The MDFe instance is the shared state: GerarXml writes DataEncerramento, and
 * ProcessarRetorno writes Situacao, Motivo and ProtocoloEncerramento.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Linq;
using Jalritor.MDF_e.Entidade;
using Jalritor.MDF_e.Schemas.leiauteEventoMDFe_v3_00;
using Jalritor.MDF_e.UtilMDFe;
using Jalritor.MDF_e.Schemas.leiauteEncMDFe_v3_00;

namespace Jalritor.MDF_e
{
    public class EncerramentoMDFe
    {
        /// <summary>
        /// Returns the same mdfe it received, changed in place. If any step throws, only Motivo
        /// gets the exception message, and Situacao and ProtocoloEncerramento keep their previous
        /// values.
        /// </summary>
        public MDFe SolicitarEncerramento(MDFe mdfe, DateTime dataEncerramento, int codUFEncerramento, int codMunicipioEncerramento, X509Certificate2 certificado)
        {
            try
            {
                Patch_Arquivos ParPatch_Arquivos = new Patch_Arquivos(null);

                // The one URL is used twice: GerarXml throws if it is empty, and the transmission
                // is sent to it.
                string URLEnvEvento = WebServiceURL.DefineURLEvento(mdfe);

                XmlDocument xml = GerarXml(mdfe, dataEncerramento, codUFEncerramento, codMunicipioEncerramento, certificado, URLEnvEvento);

                // CriarEnvelopeEncerramento also removes the first child of xml, so the signed
                // document is altered after this call.
                XmlDocument xmlEnv = CriarEnvelopeEncerramento(xml, mdfe.Ide_CodUFEmitente.ToString());

                XmlHelper XmlHelper = new XmlHelper();
                // The request is written to disk before transmission, so it is kept even when
                // sending fails.
                XmlHelper.SalvarXML(xmlEnv, mdfe.Ide_ChaveAcessoMDFe,
                    ParPatch_Arquivos.Encerramento_Envio, Tipo_Prefixo_Arquivo_MDFE.enc_);

                Transmissao transmissao = new Transmissao();
                XmlDocument xmlRetorno = transmissao.TransmitirMDFe(xmlEnv, certificado, URLEnvEvento, null);

                XmlHelper.SalvarXML(xmlRetorno, mdfe.Ide_ChaveAcessoMDFe,
                    ParPatch_Arquivos.Encerramento_Retorno, Tipo_Prefixo_Arquivo_MDFE.enc_ret_);

                ProcessarRetorno(mdfe, xmlRetorno);
            }
            catch (Exception ex)
            {
                mdfe.Motivo = ex.Message;
            }

            return mdfe;
        }

        /// <summary>
        /// Starts from a rejected state with a fixed message and no protocol, which is what is
        /// stored when the response has no infEvento. Only cStat 135 marks the closing as
        /// authorized. For example, cStat 135 with xMotivo "X" gives Motivo "135 - X".
        /// </summary>
        public void ProcessarRetorno(MDFe mdfe, XmlDocument xmlRetorno)
        {
            int situacao = (int)Tipo_Situacao_MDFe.Rejeitado;
            string mensagem = "Retorno e encerramento não processado.";
            string protocolo = null;

            XmlDocument xmlResult = new XmlDocument();
            if (xmlRetorno.GetElementsByTagName("infEvento").Count > 0)
            {
                // The first infEvento is loaded into its own document so the cStat, xMotivo and
                // nProt lookups below search only inside it.
                xmlResult.LoadXml(xmlRetorno.GetElementsByTagName("infEvento")[0].OuterXml);

                string cStat = string.Empty;
                if (xmlResult.GetElementsByTagName("cStat").Count > 0)
                    cStat = xmlResult.GetElementsByTagName("cStat")[0].InnerText;
                if (cStat.Equals("135"))
                    situacao = (int)Tipo_Situacao_MDFe.Autorizado;

                string motivo = string.Empty;
                if (xmlResult.GetElementsByTagName("xMotivo").Count > 0)
                    motivo = xmlResult.GetElementsByTagName("xMotivo")[0].InnerText;

                if (xmlResult.GetElementsByTagName("nProt").Count > 0)
                    protocolo = xmlResult.GetElementsByTagName("nProt")[0].InnerText;

                mensagem = string.Format("{0} - {1}", cStat, motivo);
            }

            mdfe.Situacao = situacao;
            mdfe.Motivo = mensagem;
            mdfe.ProtocoloEncerramento = protocolo;
        }

        /// <summary>
        /// Preenche a tag cUF do envelope e substitui o conteúdo da tag mdfeDadosMsg pelo xml
        /// </summary>
        /// <param name="xml">Documento xml a ser enviado</param>
        /// <param name="codUF">UF do emitente</param>
        public XmlDocument CriarEnvelopeEncerramento(XmlDocument xml, string codUF)
        {
            // Count() here counts the template's characters, so only an empty template is
            // rejected.
            if (SOAP_Envelopes.SOAP_Encerramento_v3_00.Count() == 0)
                throw new Exception("O envelope SOAP de Encerramento MDF-e de envio não foi localizado");

            XmlDocument xmlEnvelope = new XmlDocument();
            xmlEnvelope.LoadXml(SOAP_Envelopes.SOAP_Encerramento_v3_00);

            // Only the first cUF is filled; if the template has none, the envelope is returned
            // without it.
            if (xmlEnvelope.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode elementoCuf = xmlEnvelope.GetElementsByTagName("cUF")[0];
                elementoCuf.InnerText = codUF;
            }

            if (xmlEnvelope.GetElementsByTagName("mdfeDadosMsg").Count > 0)
            {
                XmlNode elementoMDFeDadosMsg = xmlEnvelope.GetElementsByTagName("mdfeDadosMsg")[0];
                // This changes the caller's document and must run before InnerXml is copied.
                xml.RemoveChild(xml.FirstChild); // Remove nodo <?xml version="1.0" encoding="utf-8"?>
                elementoMDFeDadosMsg.InnerXml = xml.InnerXml;
            }

            return xmlEnvelope;
        }

        private XmlDocument GerarXml(MDFe mdfe, 
            DateTime dataEncerramento, 
            int codUFEncerramento,
            int codMunicipioEncerramento,
            X509Certificate2 certificado, string url)
        {
            // Only the empty string is rejected; any other value goes on to the event build.
            if (url == "")
            {
                throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
            }

            //Envelope criado para encerramento do MDFe
            TEvento encerramento = new TEvento();
            encerramento.versao = "3.00";
            TEventoInfEvento infEvento = encerramento.infEvento = new TEventoInfEvento();

            string chaveAcessoMDFe = mdfe.Ide_ChaveAcessoMDFe;
            string tpEvento = "110112";  //MDF-e Encerramento

            // The trailing "01" is the two-digit form of nSeqEvento "1" set below. With a 44-digit
            // key the Id has 54 characters.
            string id = string.Format("ID{0}{1}{2}", tpEvento, chaveAcessoMDFe, "01");
            infEvento.Id = id;

            // The enum members carry an "Item" prefix, so UF 35 becomes "Item35". A code with no
            // such member makes Enum.Parse throw, which ends up in Motivo.
            string codigoOrgao = string.Format("Item{0}", mdfe.Ide_CodUFEmitente);
            infEvento.cOrgao = (TCOrgaoIBGE)Enum.Parse(typeof(TCOrgaoIBGE), codigoOrgao);

            string ambiente = string.Format("Item{0}", mdfe.Ide_Ambiente);
            infEvento.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), ambiente);

            decimal emitCPFNumerico, emitCNPJNumerico;
            // An empty string counts as 0; a non-numeric value throws a FormatException.
            emitCPFNumerico = mdfe.Emit_CPF == "" ? 0 : System.Convert.ToDecimal(mdfe.Emit_CPF);
            emitCNPJNumerico = mdfe.Emit_CNPJ == "" ? 0 : System.Convert.ToDecimal(mdfe.Emit_CNPJ);

            // CNPJ takes precedence over CPF. When both are zero, neither ItemElementName nor Item
            // is set.
            if (emitCNPJNumerico > 0)
            {
                infEvento.ItemElementName = ItemChoiceType.CNPJ;
                // Left-pads with zeros to 14 digits, so "123" becomes "00000000000123".
                infEvento.Item = mdfe.Emit_CNPJ.PadLeft(14, '0');
            }
            else if (emitCPFNumerico > 0)
            {
                infEvento.ItemElementName = ItemChoiceType.CPF;
                infEvento.Item = mdfe.Emit_CPF.PadLeft(11, '0');
            }

            infEvento.chMDFe = chaveAcessoMDFe;
            DateTime dhEvento = DateTime.Now;

            // Shifts the local clock by the configured number of hours before it is formatted.
            if (mdfe.FusoHorarioHorasVariacao != 0)
                dhEvento = dhEvento.AddHours(mdfe.FusoHorarioHorasVariacao);

            // Any '-' in FusoHorario is removed and one is always put in front. So "-03:00" and
            // "03:00" both end up as "...T..:..:..-03:00".
            infEvento.dhEvento = string.Format("{0}-{1}", dhEvento.ToString("yyyy-MM-ddTHH:mm:ss"), mdfe.FusoHorario.Replace("-", string.Empty));

            infEvento.tpEvento = tpEvento;
            infEvento.nSeqEvento = "1";

            TEventoInfEventoDetEvento detEvento = infEvento.detEvento = new TEventoInfEventoDetEvento();
            detEvento.versaoEvento = "3.00";

            evEncMDFe evEncMDFe = new evEncMDFe();
            evEncMDFe.descEvento = evEncMDFeDescEvento.Encerramento;
            // Refers to the manifest's existing authorization protocol.
            evEncMDFe.nProt = mdfe.Protocolo;

            evEncMDFe.dtEnc = dataEncerramento.ToString("yyyy-MM-dd");
            // DataEncerramento is set here, before transmission, so it stays set even if sending
            // later fails.
            mdfe.DataEncerramento = dataEncerramento.ToString("dd/MM/yyyy");

            codigoOrgao = string.Format("Item{0}", codUFEncerramento);
            // The same variable is reused, but this code is parsed into TCodUfIBGE_EX, a different
            // enum from the one used for cOrgao.
            evEncMDFe.cUF = (TCodUfIBGE_EX)Enum.Parse(typeof(TCodUfIBGE_EX), codigoOrgao);
            evEncMDFe.cMun = codMunicipioEncerramento.ToString();

            XmlDocument xmlEncerramento =
            Serializacao.Serializar<evEncMDFe>(evEncMDFe, "http://www.portalfiscal.inf.br/mdfe");

            //Preenche o detEvento
            if (xmlEncerramento.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerarl o xml do layout de encerrament");

            // The separately serialized event root becomes the content of detEvento.
            detEvento.Any = xmlEncerramento.DocumentElement;

            XmlDocument xml = Serializacao.Serializar<TEvento>(encerramento, "http://www.portalfiscal.inf.br/mdfe");

            // Signs the infEvento element. The returned signature is appended to the eventoMDFe
            // root; if that element is not found, the signature is not added.
            XmlElement xmlEventoMdfeAssinado = AssinarXML.AssinarXmlMdfe(xml, "infEvento", certificado);
            XmlNode eventoMdfeNode = xml.GetElementsByTagName("eventoMDFe")[0];

            if (eventoMdfeNode != null)
                eventoMdfeNode.AppendChild(xmlEventoMdfeAssinado);

            string xmlString = xml.InnerXml;
            if (xmlString == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xml;
        }
    }
}
