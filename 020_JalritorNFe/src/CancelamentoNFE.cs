/*
 * Builds, signs, sends and records the cancellation event for an issued NF-e or NFC-e.
 * SolicitarCancelamento drives the flow. It picks the 4.00 or the older schema generator and its
 * matching SOAP envelope, validates the envelope, and optionally saves the request and response to
 * disk. It then transmits the request and hands the reply to ProcessarRetorno. ProcessarRetorno
 * writes status, reason and protocol back onto the NFe object. On success it calls
 * ProcessarDocumentoParaCancelamento, which reloads the request and reply XML stored on the NFe
 * and merges them into a distribution document. The NFe instance is the shared state; each step
 * reads what an earlier step stored on it.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteCancNFe_v2_00;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Linq;
using System.Linq.Expressions;
using System.Xml;

namespace Jalritor.NF_e
{
    /// <summary>
    /// Stateless; every method takes its inputs as parameters and writes results onto the NFe
    /// passed in.
    /// </summary>
    public class CancelamentoNFE
    {
        /// <summary>
        /// Returns the same NFe instance it received, updated in place; callers read Situacao,
        /// Motivo and ProtocoloCancelameto from it afterwards.
        /// </summary>
        public NFe SolicitarCancelamento(NFe nfe, string justificativa, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            try {
                // The folders are mapped only when the files are saved (a desktop program has no
                // web request to map them through).
                Patch_Arquivos patch_Arquivos = nfe.XmlSalvarAquivo ? new Patch_Arquivos(null, nfe.Path_Salvar) : null;
                // The URL is resolved before generation because both generators throw when it is
                // an empty string; that exception lands in the catch below.
                string UrlWebService = WebServiceURL.DefineURLEvento(nfe, false);

                XmlDocument xml, xmlEnvio;
                // The flag selects both the schema classes and the envelope template, so the
                // generator and envelope calls must stay paired.
                if (!nfe.TransmitirNFe4_00)
                {
                    xml = GerarXml(nfe, justificativa, certificado, UrlWebService);                    
                    xmlEnvio = CriarEnvelopeCancelamento(xml, nfe.Ide_CodUFEmitente.ToString());
                }
                else
                {
                    xml = GerarXml_4_00(nfe, justificativa, certificado, UrlWebService);
                    xmlEnvio = CriarEnvelopeCancelamento_4_00(xml, nfe.Ide_CodUFEmitente.ToString());
                }

                // Runs before anything is saved or transmitted, so a rejected envelope is neither
                // written to disk nor sent.
                ValidarXml.ValidarXMLCancelamento_4_00(xmlEnvio);

                var tipoPatchArquivo = String.Empty;

                XmlHelper xmlHelper = new XmlHelper();
                if (patch_Arquivos != null)
                {
                    // Model "55" selects the NF-e folders; any other model value falls to the
                    // NFC-e folders.
                    if (nfe.Ide_ModeloDocumento == "55")
                        tipoPatchArquivo = patch_Arquivos.Cancelamento_Envio;
                    else
                        tipoPatchArquivo = patch_Arquivos.CancelamentoNFCe_Envio;

                    // Saved under the access key with the can_ prefix; the reply below uses
                    // can_ret_ so the two files do not collide.
                    xmlHelper.SalvarXML(xmlEnvio, nfe.Ide_ChaveAcessoNFe, tipoPatchArquivo, Tipo_Prefixo_Arquivo_NFE.can_);
                }
                // Kept on the NFe because ProcessarDocumentoParaCancelamento reloads this string
                // later to extract the evento element.
                nfe.XmlCancelamento = xmlEnvio.InnerXml;

                Transmissao transmissao = new Transmissao();
                XmlDocument xmlRetorno = transmissao.TransmitirNFE(xmlEnvio, certificado, UrlWebService, null, nfe.TransmitirNFe4_00);

                if (patch_Arquivos != null)
                {
                    if (nfe.Ide_ModeloDocumento == "55")
                        tipoPatchArquivo = patch_Arquivos.Cancelamento_Retorno;
                    else
                        tipoPatchArquivo = patch_Arquivos.CancelamentoNFCe_Retorno;

                    xmlHelper.SalvarXML(xmlRetorno, nfe.Ide_ChaveAcessoNFe, tipoPatchArquivo, Tipo_Prefixo_Arquivo_NFE.can_ret_);
                }
                // Must be set before ProcessarRetorno, which reaches
                // ProcessarDocumentoParaCancelamento, which parses this string.
                nfe.XmlRetCancelamento = xmlRetorno.InnerXml;

                ProcessarRetorno(nfe, xmlRetorno);
            } catch (Exception ex) {
                // Any exception from generation, validation, saving, transmission or processing
                // ends up here, and only Motivo is set. Situacao keeps whatever value it had
                // before.
                nfe.Motivo = ex.Message;
            }
            return nfe;
        }

        /// <summary>
        /// Public, so it can also be called with a reply obtained elsewhere. On success it then
        /// needs nfe.XmlCancelamento and nfe.XmlRetCancelamento to already hold parseable XML.
        /// </summary>
        public void ProcessarRetorno(NFe nfe, XmlDocument xmlRetorno)
        {
            // Defaults used when the reply has no infEvento: Situacao 3, a fixed message and a
            // null protocol.
            int statusRetorno = 3;
            string motivoRetorno = "Retorno do cancelamento não processado.";
            string protocoloCancelamento = null;

            XmlDocument xmlDocCancelamento = new XmlDocument();
            if (xmlRetorno.GetElementsByTagName("infEvento").Count > 0)
            {
                // Only the first infEvento is examined; it is copied into its own document so the
                // tag lookups below cannot match elements outside it.
                xmlDocCancelamento.LoadXml(xmlRetorno.GetElementsByTagName("infEvento")[0].OuterXml);
                string cStat = string.Empty;

                if (xmlDocCancelamento.GetElementsByTagName("cStat").Count > 0)
                    cStat = xmlDocCancelamento.GetElementsByTagName("cStat")[0].InnerText;

                // Only these two codes set Situacao to 2; every other code, including an empty
                // one, leaves it at 3.
                if (cStat.Equals("135") || cStat.Equals("155"))
                    statusRetorno = 2;

                string xMotivo = string.Empty;

                if (xmlDocCancelamento.GetElementsByTagName("xMotivo").Count > 0)
                    xMotivo = xmlDocCancelamento.GetElementsByTagName("xMotivo")[0].InnerText;

                if (xmlDocCancelamento.GetElementsByTagName("nProt").Count > 0)
                    protocoloCancelamento = xmlDocCancelamento.GetElementsByTagName("nProt")[0].InnerText;

                // Example: cStat "135" and xMotivo "Evento registrado" give "135 - Evento
                // registrado". A missing cStat still produces " - " followed by the reason.
                motivoRetorno = string.Format("{0} - {1}", cStat, xMotivo);
            }

            nfe.Situacao = statusRetorno;
            nfe.Motivo = motivoRetorno;
            nfe.ProtocoloCancelameto = protocoloCancelamento;

            // These checks match the exact "cStat - xMotivo" text built above, so a difference in
            // the returned wording skips the hint.
            if (nfe.Motivo.Contains("577 - Rejeicao: A data do evento nao pode ser menor que a data de emissao da NF-e") || 
                nfe.Motivo.Contains("579 - Rejeicao: A data do evento nao pode ser menor que a data de autorizacao para NF-e nao emitida em contingencia")) {
                nfe.Motivo += ". Verifique se o horário do servidor e fuso horário informado no cadastro da empresa estão corretos.";
            }

            //Processar arquivo para cancelamento
            if (nfe.Situacao == 2 && !string.IsNullOrEmpty(nfe.ProtocoloCancelameto))
                ProcessarDocumentoParaCancelamento(nfe);
        }

        /// <summary>
        /// Merges the signed request and the service reply into the NFE_Cancelamento_4_00 template.
        /// The 4.00 template is used whichever schema version was transmitted.
        /// </summary>
        private static void ProcessarDocumentoParaCancelamento(NFe nfe)
        {
            //Recupera o xml de cancelamento montado
            XmlDocument xmlCancelamentoDoc = new XmlDocument();
            xmlCancelamentoDoc.LoadXml(nfe.XmlCancelamento);

            XmlDocument xmlRetCancelamentoDoc = new XmlDocument();
            xmlRetCancelamentoDoc.LoadXml(nfe.XmlRetCancelamento);

            XmlDocument xmlCancelamentoCompleto = new XmlDocument();
            xmlCancelamentoCompleto.LoadXml(SOAP_Envelopes.NFE_Cancelamento_4_00);

            // The evento element from the sent envelope becomes the whole content of envEvento; if
            // none is found, envEvento is emptied.
            if (xmlCancelamentoCompleto.GetElementsByTagName("envEvento").Count > 0) {
                string xmlNFe = string.Empty;
                //Recuperando o XML de cancelamento de dentro do envelope
                if (xmlCancelamentoDoc.GetElementsByTagName("evento").Count > 0)
                    xmlNFe = xmlCancelamentoDoc.GetElementsByTagName("evento")[0].OuterXml;

                xmlCancelamentoCompleto.GetElementsByTagName("envEvento")[0].InnerXml = xmlNFe;
            }

            //Recuperando o Retorno do XML do cancelamento
            if (xmlCancelamentoCompleto.GetElementsByTagName("retEnvEvento").Count > 0) {
                // Likewise replaces the template's retEnvEvento content with the retEvento element
                // from the reply.
                string xmlNFe = string.Empty;
                //Recuperando o XML de cancelamento de dentro do envelope
                if (xmlRetCancelamentoDoc.GetElementsByTagName("retEnvEvento").Count > 0)
                    xmlNFe = xmlRetCancelamentoDoc.GetElementsByTagName("retEvento")[0].OuterXml;

                xmlCancelamentoCompleto.GetElementsByTagName("retEnvEvento")[0].InnerXml = xmlNFe;
            }

            //Processar arquivo para preenchimento do proc DENFE
            if (nfe.XmlSalvarAquivo)
            {
                // The folder mapping is built again here rather than passed in, from the same
                // Path_Salvar used by SolicitarCancelamento.
                Patch_Arquivos patch_Arquivos = new Patch_Arquivos(null, nfe.Path_Salvar);
                //Salva o XML de cancelamento no HD
                XmlHelper xmlHelper = new XmlHelper();
                var patch = string.Empty;

                if (nfe.Ide_ModeloDocumento == "55")
                    patch = patch_Arquivos.NFe_DistribuicaoCanceladas;
                else
                    patch = patch_Arquivos.NFCe_DistribuicaoCanceladas;

                // XmlCancelamento is overwritten with SalvarXML's return value, replacing the
                // envelope string stored earlier.
                nfe.XmlCancelamento = xmlHelper.SalvarXML(xmlCancelamentoCompleto, nfe.Ide_ChaveAcessoNFe, patch, Tipo_Prefixo_Arquivo_NFE.can_);
            }
            else
            {
                // When files are not saved, the merged document is kept only in memory on
                // XmlDistribuicao.
                nfe.XmlDistribuicao = xmlCancelamentoCompleto.InnerXml;
            }
        }

        /// <summary>
        /// 4.00 generator. It returns a serialized TEnvEvento holding a single signed cancellation
        /// event.
        /// </summary>
        private XmlDocument GerarXml_4_00(NFe nfe, string justificativa, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, string url) {
            // Only an empty string is rejected; a null URL passes this check.
            if (url == "")
            {
                throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
            }

            Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEnvEvento cancecelarNfe = new Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEnvEvento();
            cancecelarNfe.evento = new Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEvento[1];
            // One event per batch with a fixed batch id "0"; the event sequence set further down
            // is fixed at "1".
            cancecelarNfe.idLote = "0";
            cancecelarNfe.versao = "1.00";

            Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEvento evento = new Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEvento();
            evento.versao = "1.00";
            cancecelarNfe.evento[0] = evento;

            var infEvento = evento.infEvento = new Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEventoInfEvento();

            string ChavaNFe = nfe.Ide_ChaveAcessoNFe;
            // Built from fixed text around the access key. Example: key K gives "ID110111" + K +
            // "01". The middle code matches the tpEvento set below.
            string Id = string.Format("ID{0}{1}{2}", "110111", ChavaNFe, "01");

            infEvento.Id = Id;

            string strCOrientao = string.Format("Item{0}", nfe.Ide_CodUFEmitente);
            // The UF code maps to an enum member by name, e.g. 35 becomes "Item35". A code with no
            // such member makes Enum.Parse throw.
            infEvento.cOrgao = (Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TCOrgaoIBGE)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TCOrgaoIBGE), strCOrientao);

            string tpAmb = string.Format("Item{0}", nfe.Ide_Ambiente);
            infEvento.tpAmb = (Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TAmb)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TAmb), tpAmb);

            string cnpj = ConversorHelper.SomenteNumeros(nfe.Emit_CNPJ);
            string cpf = ConversorHelper.SomenteNumeros(nfe.Emit_CPF);

            // Only digits are kept. A non-empty CNPJ is padded to 14; otherwise the CPF is padded
            // to 11. Example: CPF digits "123" become "00000000123", 11 chars, so the CPF choice
            // is used.
            string cnpjCpfDest = cnpj.Length > 0 ? cnpj.PadLeft(14, '0') : cpf.PadLeft(11, '0');
            
            // The padded length alone picks the element: exactly 14 means CNPJ, any other length
            // means CPF.
            if (cnpjCpfDest.Length == 14)
                infEvento.ItemElementName = Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.ItemChoiceType.CNPJ;
            else
                infEvento.ItemElementName = Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.ItemChoiceType.CPF;

            infEvento.Item = cnpjCpfDest;
            infEvento.chNFe = ChavaNFe;

            var fusoHora = DateTime.Now;

            // Shifts the local clock by whole hours. Example: a variation of -1 turns 10:00 local
            // into 09:00 in the event time.
            if (nfe.FusoHorarioHorasVariacao != 0)
                fusoHora = fusoHora.AddHours(nfe.FusoHorarioHorasVariacao);

            // Every "-" is stripped from FusoHorario and a single "-" is prefixed, so "-03:00"
            // yields a timestamp ending in "-03:00". The written offset always starts with "-".
            infEvento.dhEvento = string.Format("{0}-{1}"
                , fusoHora.ToString("yyyy-MM-ddTHH:mm:ss")
                , nfe.FusoHorario.Replace("-", string.Empty));

            infEvento.tpEvento = Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEventoInfEventoTpEvento.Item110111;
            infEvento.nSeqEvento = "1";
            infEvento.verEvento = Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEventoInfEventoVerEvento.Item100;

            //Monta detalhes do evento
            var detEvento = infEvento.detEvento = new Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEventoInfEventoDetEvento();
            detEvento.descEvento = Jalritor.NF_e.Schemas._4_00.leiauteCancNFe_v2_00.TEventoInfEventoDetEventoDescEvento.Cancelamento;
            detEvento.nProt = nfe.Protocolo;

            //Retirado caracteres especiais da justificativa
            justificativa = new CaracteresEspeciais().RemoverCaracteresEspeciais(justificativa);

            //Remove espaços em branco no início/final da justificativa
            justificativa = justificativa.Trim();

            //Verifica se o motivo informado é vazio, caso seja ele grava um msg padrão no xml
            if (string.IsNullOrEmpty(justificativa))
                justificativa = string.Format("Cancelamento da NFe {0}", ChavaNFe);

            // An empty or whitespace-only justification, after cleanup, is replaced by the default
            // text naming the access key.
            detEvento.xJust = justificativa;

            XmlDocument doc = Serializacao.Serializar(cancecelarNfe, "http://www.portalfiscal.inf.br/nfe");

            // Signs the infEvento element identified by its Id attribute; the returned signature
            // element is attached separately below.
            XmlElement sig = AssinarXML.AssinarXmlNfe(doc, "infEvento", certificado);

            XmlNode nNode = doc.GetElementsByTagName("evento")[0];
            if (nNode != null)
            {
                // The signature becomes the last child of the first evento element, after
                // infEvento.
                nNode.AppendChild(sig);
            }

            string xml = doc.InnerXml;
            if (xml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return doc;
        }

        /// <summary>
        /// Wraps the 4.00 event in its SOAP template. codUF is not read here; only nfeDadosMsg is
        /// filled.
        /// </summary>
        public XmlDocument CriarEnvelopeCancelamento_4_00(XmlDocument xml, string codUF)
        {
            var xmlEnvio = SOAP_Envelopes.SOAP_Cancelamento;
            if (xmlEnvio.Count() == 0)
                throw new Exception("O envelope SOAP do Cancelamento NF-e de envio não foi localizado");

            XmlDocument xmlEnvioSoap = new XmlDocument();
            xmlEnvioSoap.LoadXml(SOAP_Envelopes.SOAP_Cancelamento_4_00);

            if (xmlEnvioSoap.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode node = xmlEnvioSoap.GetElementsByTagName("nfeDadosMsg")[0];
                //removo o XML do converte e add o novo xml dentro do elemento nfeDadosMsg
                xml.RemoveChild(xml.FirstChild);
                node.InnerXml = xml.InnerXml;
            }

            return xmlEnvioSoap;
        }

        /// <summary>
        /// Older-schema generator. It mirrors GerarXml_4_00, except the author is always written as
        /// CNPJ using Emit_CNPJ exactly as stored, without digit stripping or padding.
        /// </summary>
        private XmlDocument GerarXml(NFe nfe, string justificativa, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, string url)
        {
            if (url == "")
            {
                throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
            }

            TEnvEvento cancecelarNfe = new TEnvEvento();
            cancecelarNfe.evento = new TEvento[1];
            cancecelarNfe.idLote = "0";
            cancecelarNfe.versao = "1.00";

            TEvento evento = new TEvento();
            evento.versao = "1.00";
            cancecelarNfe.evento[0] = evento;

            var infEvento = evento.infEvento = new TEventoInfEvento();
            
            string ChavaNFe = nfe.Ide_ChaveAcessoNFe;
            string Id = string.Format("ID{0}{1}{2}", "110111", ChavaNFe, "01");
            
            infEvento.Id = Id;
            
            string strCOrientao = string.Format("Item{0}", nfe.Ide_CodUFEmitente);
            // As in the 4.00 path, a UF code without a matching "Item" enum member makes
            // Enum.Parse throw.
            infEvento.cOrgao = (TCOrgaoIBGE)Enum.Parse(typeof(TCOrgaoIBGE), strCOrientao);
            
            string tpAmb = string.Format("Item{0}", nfe.Ide_Ambiente);
            infEvento.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), tpAmb);
            
            infEvento.ItemElementName = Jalritor.NF_e.Schemas.leiauteCancNFe_v2_00.ItemChoiceType.CNPJ;
            infEvento.Item = nfe.Emit_CNPJ;
            infEvento.chNFe = ChavaNFe;
            
            var fusoHora = DateTime.Now;

            if (nfe.FusoHorarioHorasVariacao != 0)
                fusoHora = fusoHora.AddHours(nfe.FusoHorarioHorasVariacao);

            // Same offset handling as the 4.00 path: dashes are removed from FusoHorario and one
            // leading "-" is written.
            infEvento.dhEvento = string.Format("{0}-{1}"
                , fusoHora.ToString("yyyy-MM-ddTHH:mm:ss")
                , nfe.FusoHorario.Replace("-", string.Empty));

            infEvento.tpEvento = TEventoInfEventoTpEvento.Item110111;
            infEvento.nSeqEvento = "1";
            infEvento.verEvento = TEventoInfEventoVerEvento.Item100;
            
            //Monta detalhes do evento
            var detEvento = infEvento.detEvento = new TEventoInfEventoDetEvento();
            detEvento.descEvento = TEventoInfEventoDetEventoDescEvento.Cancelamento;
            detEvento.nProt = nfe.Protocolo;

            //Retirado caracteres especiais da justificativa
            justificativa = new CaracteresEspeciais().RemoverCaracteresEspeciais(justificativa);

            //Remove espaços em branco no início/final da justificativa
            justificativa = justificativa.Trim();

            //Verifica se o motivo informado é vazio, caso seja ele grava um msg padrão no xml
            if (string.IsNullOrEmpty(justificativa))
                justificativa = string.Format("Cancelamento da NFe {0}", ChavaNFe);

            detEvento.xJust = justificativa;

            XmlDocument doc = Serializacao.Serializar(cancecelarNfe,"http://www.portalfiscal.inf.br/nfe");
          
            XmlElement sig = AssinarXML.AssinarXmlNfe(doc, "infEvento", certificado);

            XmlNode nNode = doc.GetElementsByTagName("evento")[0];
            if(nNode != null)
            {
                nNode.AppendChild(sig);
            }
            
            string xml = doc.InnerXml;
            if (xml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return doc;
        }


        /// <summary>
        /// Older-schema envelope. It writes the emitter's UF code into the cUF header element and
        /// then places the event inside nfeDadosMsg.
        /// </summary>
        public XmlDocument CriarEnvelopeCancelamento(XmlDocument xml,string codUF)
        {
            var xmlEnvio = SOAP_Envelopes.SOAP_Cancelamento;
            if (xmlEnvio.Count() == 0)
                throw new Exception("O envelope SOAP do Cancelamento NF-e de envio não foi localizado");

            XmlDocument xmlEnvioSoap = new XmlDocument();
            xmlEnvioSoap.LoadXml(SOAP_Envelopes.SOAP_Cancelamento);

            if (xmlEnvioSoap.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode node = xmlEnvioSoap.GetElementsByTagName("cUF")[0];
                // The template may lack cUF; in that case the header is left as loaded and only
                // the body is filled.
                node.InnerText = codUF;
            }

            if(xmlEnvioSoap.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode node = xmlEnvioSoap.GetElementsByTagName("nfeDadosMsg")[0];
                //removo o XML do converte e add o novo xml dentro do elemento nfeDadosMsg
                xml.RemoveChild(xml.FirstChild);
                node.InnerXml = xml.InnerXml;
            }

            return xmlEnvioSoap;
        }

    }
}
