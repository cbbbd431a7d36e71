/*
 * Registers a service-in-disagreement event from the tomador for a CT-e and stores the files
 * exchanged. ManifestarPrestacaoServicoDesacordo builds and signs the event with GerarXml and
 * wraps it in a SOAP envelope that carries the UF code. It then saves and sends the envelope,
 * saves the response and lets ProcessarRetorno set the status, protocol and situation on the
 * CTeManifestarDesacordo object. XmlEnvio and XmlRetConsulta must be filled before
 * ProcessarArquivoDistribuicao merges the sent event and the returned result into a distribution
 * file.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.UtilCTe;
using Jalritor.CT_e.Schemas.CTe_4_00.eventoCTe_v4_00;
using Jalritor.CT_e.Schemas.CTe_4_00.evPrestDesacordo_v4_00;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.CT_e
{
    public class ManifestacaoTomador
    {
        public void ManifestarPrestacaoServicoDesacordo(CTeManifestarDesacordo cte, string motivo, X509Certificate2 certificado)
        {
            try
            {
                string URLService = WebServiceURL_4_00.DefineURLEvento(cte);
                Patch_Arquivos patch = new Patch_Arquivos();
                // Motivo holds the reason until GerarXml copies it to xObs. ProcessarRetorno later
                // replaces it with "cStat - xMotivo".
                cte.Motivo = motivo;
                var xmlGerado = GerarXml(cte, certificado);
                var xmlEnvelope = CriarEnvelopePrestacaoServicoDesacordo(xmlGerado, cte.Ide_CodUFEmitente.ToString());

                new XmlHelper().SalvarXML(xmlEnvelope, cte.Ide_ChaveAcessoCTe, patch.PrestacaoServicoDesacordo_Envio, Tipo_Prefixo_Arquivo_CTE.desac_);
                cte.XmlEnvio = xmlEnvelope.InnerXml;

                var xmlRetorno = new Transmissao().TransmitirCTE(xmlEnvelope, certificado, URLService);
                new XmlHelper().SalvarXML(xmlRetorno, cte.Ide_ChaveAcessoCTe, patch.PrestacaoServicoDesacordo_Retorno, Tipo_Prefixo_Arquivo_CTE.desac_ret_);
                this.ProcessarRetorno(cte, xmlEnvelope, xmlRetorno);
                cte.XmlRetConsulta = xmlRetorno.InnerXml;


                // Protocolo is set only for an accepted status with nProt, so only then is the
                // distribution file built from the XmlEnvio and XmlRetConsulta assigned above.
                if (!string.IsNullOrEmpty(cte.Protocolo))
                {
                    var xmlDistribuicao = this.ProcessarArquivoDistribuicao(cte);
                    new XmlHelper().SalvarXML(xmlDistribuicao, cte.Ide_ChaveAcessoCTe, patch.PrestacaoServicoDesacordo_Distribuicao, Tipo_Prefixo_Arquivo_CTE.desac_dist_);
                }
            }
            catch (Exception e)
            {
                // Any failure is rethrown as a plain Exception that carries only the original
                // message.
                throw new Exception(e.Message);
            }
        }
        /// <summary>
        /// Fills a new copy of the distribution template. Its eventoCTe gets the inner XML of the
        /// first eventoCTe in the sent envelope, and its retEventoCTe gets that of the first
        /// retEventoCTe in the response. A source without the element empties the target. Template
        /// elements that are missing are not filled.
        /// </summary>
        private XmlDocument ProcessarArquivoDistribuicao(CTeManifestarDesacordo cte)
        {
            XmlDocument xmlEnvio = new XmlDocument();
            xmlEnvio.LoadXml(cte.XmlEnvio);

            XmlDocument xmlRetEvento = new XmlDocument();
            xmlRetEvento.LoadXml(cte.XmlRetConsulta);

            XmlDocument soapEnvelopeXml = new XmlDocument();
            soapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_PrestacaoServicoDesacordoDistribuicao);

            if (soapEnvelopeXml.GetElementsByTagName("eventoCTe").Count > 0)
            {
                var xmlChildEnvio = string.Empty;
                if (xmlEnvio.GetElementsByTagName("eventoCTe").Count > 0)
                    xmlChildEnvio = xmlEnvio.GetElementsByTagName("eventoCTe")[0].InnerXml;

                soapEnvelopeXml.GetElementsByTagName("eventoCTe")[0].InnerXml = xmlChildEnvio;
            }

            if (soapEnvelopeXml.GetElementsByTagName("retEventoCTe").Count > 0)
            {
                var xmlChildRetorno = string.Empty;
                if (xmlRetEvento.GetElementsByTagName("retEventoCTe").Count > 0)
                    xmlChildRetorno = xmlRetEvento.GetElementsByTagName("retEventoCTe")[0].InnerXml;

                soapEnvelopeXml.GetElementsByTagName("retEventoCTe")[0].InnerXml = xmlChildRetorno;
            }

            return soapEnvelopeXml;
        }
        #region[ GeraXml ]

        public XmlDocument GerarXml(CTeManifestarDesacordo cte, X509Certificate2 certificado)
        {

            var tipoEvento = "610110";
            // The access key must be exactly 44 characters.
            if (cte.Ide_ChaveAcessoCTe.Length != 44)
                throw new Exception("Chave de acesso inválida.");

            var evento = new TEvento();
            evento.versao = "4.00";
            var infEvento = evento.infEvento = new TEventoInfEvento();

            // The Id joins "ID", the event type, the key and the sequence number padded to 3
            // digits. For example, sequence "1" gives a 55-character Id ending in "001", which is
            // also stored in cte.Id.
            cte.Id = string.Format("ID{0}{1}{2}", tipoEvento, cte.Ide_ChaveAcessoCTe, cte.NumeroSequenciaEvento.PadLeft(3, '0'));
            infEvento.Id = cte.Id;
            // Orgao
            string Orgao = string.Format("Item{0}", cte.Ide_CodUFEmitente);
            // The UF code and the environment become enum members by name, e.g. 35 becomes
            // "Item35". Enum.Parse throws for values with no such member.
            infEvento.cOrgao = (TCOrgaoIBGE)Enum.Parse(typeof(TCOrgaoIBGE), Orgao);
            // Ambiente
            string Ambiente = string.Format("Item{0}", cte.Ide_Ambiente);
            infEvento.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), Ambiente);
            infEvento.Item = cte.Emit_CNPJ;
            infEvento.ItemElementName = ItemChoiceType.CNPJ;
            infEvento.chCTe = cte.Ide_ChaveAcessoCTe;

            // The local clock is formatted yyyy-MM-ddTHH:mm:ss, and cte.FusoHorario is appended as
            // it is, so it must already be offset text such as "-03:00".
            string FusoHorario = string.Format("{0}{1}", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"), cte.FusoHorario);

            infEvento.dhEvento = FusoHorario;
            infEvento.tpEvento = tipoEvento;
            infEvento.nSeqEvento = cte.NumeroSequenciaEvento;
            var detEvento = infEvento.detEvento = new TEventoInfEventoDetEvento();
            detEvento.versaoEvento = "4.00";
            // Conteúdo específico da Prestação de Serviço em Desacordo

            var evPrestDesacordo = new evPrestDesacordo();

            evPrestDesacordo.descEvento = evPrestDesacordoDescEvento.PrestacaodoServicoemDesacordo;
            evPrestDesacordo.indDesacordoOper = evPrestDesacordoIndDesacordoOper.Item1;
            evPrestDesacordo.xObs = cte.Motivo;

            // The event body is serialized on its own and its XML declaration removed, so that
            // only its elements go into detEvento.
            var xmlEvDesacordo = Serializacao.Serializar(evPrestDesacordo, "http://www.portalfiscal.inf.br/cte");
            var oldNode = xmlEvDesacordo.ChildNodes.OfType<XmlNode>().Where(x => x.NodeType == XmlNodeType.XmlDeclaration).ToList();
            oldNode.ForEach(x => xmlEvDesacordo.RemoveChild(x));

            // converte o objeto TEvento para XmlDocument
            var xmlEvento = Serializacao.Serializar(evento, "http://www.portalfiscal.inf.br/cte");
            xmlEvento.GetElementsByTagName("detEvento")[0].InnerXml = xmlEvDesacordo.InnerXml;

            // The signature covers infEvento and is appended to the eventoCTe element. If that
            // element is missing, the event stays unsigned.
            var signedXml = AssinarXML.AssinarXmlCte(xmlEvento, "infEvento", certificado);

            var evepedido = xmlEvento.GetElementsByTagName("eventoCTe")[0];
            evepedido?.AppendChild(signedXml);

            // obtém string do XML do pedido
            var retorno = xmlEvento.InnerXml;
            if (retorno == string.Empty)
                throw new Exception("Não foi possível gerar o xml");
            return xmlEvento;
        }
        #endregion

        /// <summary>
        /// Writes codUF into the template's first cUF and puts the event in cteDadosMsg after
        /// removing its first child, the serializer's XML declaration. This changes the caller's
        /// document.
        /// </summary>
        private XmlDocument CriarEnvelopePrestacaoServicoDesacordo(XmlDocument xml, string codUF)
        {
            if (SOAP_Envelopes.SOAP_PrestacaoServicoDesacordo.Count() <= 0)
                throw new Exception("O envelope SOAP da Prestação de Serviço em Desacordo não foi localizado");

            XmlDocument soapEnvelopeXml = new XmlDocument();
            soapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_PrestacaoServicoDesacordo);

            if (soapEnvelopeXml.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode cUF = soapEnvelopeXml.GetElementsByTagName("cUF")[0];
                cUF.InnerText = codUF;
            }

            if (soapEnvelopeXml.GetElementsByTagName("cteDadosMsg").Count > 0)
            {
                XmlNode cteDadosMsg = soapEnvelopeXml.GetElementsByTagName("cteDadosMsg")[0];
                xml.RemoveChild(xml.FirstChild);
                cteDadosMsg.InnerXml = xml.InnerXml;
            }

            return soapEnvelopeXml;
        }
        /// <summary>
        /// Reads the first cStat and xMotivo in the response, or empty text when they are absent.
        /// Status 128 or 135 marks the object Autorizado and takes nProt and dhRegEvento when
        /// present. Any other status, empty included, marks it Falha.
        /// </summary>
        private void ProcessarRetorno(CTeManifestarDesacordo cte, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string Status = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                Status = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string Motivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                Motivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            string motivo = string.Format("{0} - {1}", Status, Motivo);

            cte.cStat = Status;
            cte.Motivo = motivo;
            if (Status.Equals("128") || Status.Equals("135"))
            {
                if (xmlRetorno.GetElementsByTagName("nProt").Count > 0)
                {
                    cte.Protocolo = xmlRetorno.GetElementsByTagName("nProt")[0].InnerText;
                }

                if (xmlRetorno.GetElementsByTagName("dhRegEvento").Count > 0)
                {
                    string dataEvento = xmlRetorno.GetElementsByTagName("dhRegEvento")[0].InnerText;
                    cte.DataHoraAutorizacao = FormatHelper.DataHora(dataEvento, FormatHelper.FormatHoraMinuto.HH_MM_SS);
                }

                cte.Situacao = (int)SituacaoCTe.Autorizado;
            }
            else
            {
                cte.Situacao = (int)SituacaoCTe.Falha;
            }
        }
    }
}
