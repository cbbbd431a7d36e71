/*
 * Checks whether the NF-e web service for the emitter's state is operating, and reports a numeric
 * status and a message through out parameters. Consultar follows the same two-version split as the
 * receipt query. It builds a TConsStatServ request with GerarXml or GerarXml_4_00 and wraps it
 * with the matching CriarEnvelope method. Only the 4.00 envelope is validated, and then the
 * envelope is transmitted and ProcessarRetorno reads cStat and xMotivo. Before sending, Consultar
 * sets ServicePointManager.SecurityProtocol, which is a process-wide setting that affects later
 * connections too. Every exception becomes a status code and message instead of propagating.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using Jalritor.NF_e.Schemas;
using System;
using System.Linq;
using System.Xml;
using Jalritor.NF_e.Schemas.leiauteConsStatServ_v2_00;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using Schemas_4_00 = Jalritor.NF_e.Schemas._4_00.leiauteConsStatServ_v4_00;

namespace Jalritor.NF_e
{
    public class ConsultaStatusServico
    {
        /// <summary>
        /// codStatus is the service cStat on success, and motivo is either its xMotivo or a fixed
        /// unavailability text, as decided in ProcessarRetorno.
        /// </summary>
        public void Consultar(NFe nfe, X509Certificate2 certificado, out int codStatus, out string motivo)
        {
            try
            {
                //Define URL de acordo com o ambiente
                string url = WebServiceURL.DefineURLConsultaStatus(nfe);

                XmlDocument xml;
                XmlDocument envelope;
                if (!nfe.TransmitirNFe4_00)
                {
                    //Gerar o xml com a versão do aplicativo
                    xml = GerarXml(nfe.Ide_CodUFEmitente.ToString(), nfe.Ide_Ambiente);

                    //Envelopar o xml
                    envelope = CriarEnvelopeConsultaStatus(xml, nfe.Ide_CodUFEmitente);
                }
                else
                {
                    //Gerar o xml com a versão do aplicativo
                    xml = GerarXml_4_00(nfe.Ide_CodUFEmitente.ToString(), nfe.Ide_Ambiente);

                    //Envelopar o xml
                    envelope = CriarEnvelopeConsultaStatus_4_00(xml, nfe.Ide_CodUFEmitente);
                }

                //forçar o uso do protocolo TLS
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls;

                //Validar o xml da consulta do status do serviço, antes de enviar para o webservice
                if (nfe.TransmitirNFe4_00)
                    ValidarXml.ValidarXMLStatusServico_4_00(envelope);

                //Transmitir
                Transmissao transmissao = new Transmissao();
                // The TLS setting above must be in place before this call, because the protocol is
                // negotiated when the connection is opened.
                XmlDocument doc = transmissao.TransmitirNFE(envelope, certificado, url, null, nfe.TransmitirNFe4_00);

                //Processar o XML de Retorno
                ProcessarRetorno(doc, out codStatus, out motivo);

            }
            catch (Exception ex)
            {
                // On failure the status is the integer value of NotaFiscalSituacao.Contingencia, a
                // note-situation value rather than a service cStat. The message is the raw
                // exception text.
                codStatus = (int)NotaFiscalSituacao.Contingencia;
                motivo = ex.Message;                
            }
        }

        public XmlDocument CriarEnvelopeConsultaStatus(XmlDocument xml, int codUF)
        {
            // Only the general template is checked for emptiness, even when code 29 loads the
            // other template below.
            if (SOAP_Envelopes.SOAP_ConsultaStatusServico.Count() == 0)
                throw new Exception("O envelope SOAP da Consulta Status do Serviço não foi localizado");

            //Obtendo do arquivo XML do SoapEnvelope a ser enviando

            XmlDocument SoapEnvelopeXml = new XmlDocument();
            // The numeric IBGE state code 29 selects a separate envelope template. Every other
            // code uses the general one.
            if (codUF == 29) //Bahia
            {
                SoapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_ConsultaStatusServico_BA);
            }
            else
            {
                SoapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_ConsultaStatusServico);
            }

            //cUF
            if (SoapEnvelopeXml.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("cUF")[0];
                // The header cUF is filled from the integer code, so it matches the value used to
                // pick the template.
                node.InnerText = codUF.ToString();
            }

            //versaoDados
            if (SoapEnvelopeXml.GetElementsByTagName("versaoDados").Count > 0)
            {
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("versaoDados")[0];
                // The data version is fixed at 3.10, matching the body built by GerarXml.
                node.InnerText = "3.10";
            }

            //nfeDadosMsg
            if (SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg")[0];
                
                // Removes the serializer's XML declaration, which is assumed to be the first
                // child, so the request can sit inside nfeDadosMsg. This modifies the caller's
                // document.
                xml.RemoveChild(xml.FirstChild);
                
                node.InnerXml = xml.InnerXml; // xml está sem a tag de encodding
            }

            return SoapEnvelopeXml;
        }

        /// <summary>
        /// The 4.00 envelope uses one template for all states and sets no header values, so codUF
        /// is not used.
        /// </summary>
        public XmlDocument CriarEnvelopeConsultaStatus_4_00(XmlDocument xml, int codUF)
        {
            if (SOAP_Envelopes.SOAP_ConsultaStatusServico_v4_00.Count() == 0)
                throw new Exception("O envelope SOAP da Consulta Status do Serviço não foi localizado");

            //Obtendo do arquivo XML do SoapEnvelope a ser enviando
            XmlDocument SoapEnvelopeXml = new XmlDocument();
            SoapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_ConsultaStatusServico_v4_00);
            
            //nfeDadosMsg
            if (SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg")[0];

                xml.RemoveChild(xml.FirstChild);

                node.InnerXml = xml.InnerXml; // xml está sem a tag de encodding
            }

            return SoapEnvelopeXml;
        }

        public XmlDocument GerarXml(string codUF, int ambiente)
        {
            // The 3.10 request is built from the v2_00 layout classes, with versao set to "3.10".
            var consStat = new Schemas.leiauteConsStatServ_v2_00.TConsStatServ();
            
            string item = string.Format("Item{0}", ambiente);
            consStat.tpAmb = (Schemas.leiauteConsStatServ_v2_00.TAmb)Enum.Parse(typeof(Schemas.leiauteConsStatServ_v2_00.TAmb), item);
            
            consStat.versao = "3.10";
            consStat.xServ = TConsStatServXServ.STATUS;

            string CoditemcUF = string.Format("Item{0}", codUF);
            // The state code is mapped to an enum member by name. For example, "29" becomes
            // "Item29". Enum.Parse throws for an unknown code.
            consStat.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), CoditemcUF);

            XmlDocument xml = Serializacao.Serializar(consStat, "http://www.portalfiscal.inf.br/nfe");

            if (string.IsNullOrEmpty(xml.InnerXml))
                throw new Exception("Não foi possivel gerar o xml.");

            return xml;
        }

        public XmlDocument GerarXml_4_00(string codUF, int ambiente)
        {
            var consStat = new Schemas_4_00.TConsStatServ();

            string item = string.Format("Item{0}", ambiente);
            // The IsDefined checks turn an unknown environment or state into a specific message
            // before Enum.Parse can throw its generic one. Names must match exactly.
            if (!Enum.IsDefined(typeof(Schemas_4_00.TAmb), item))
                throw new Exception("Tipo do Ambiente inválido!");

            consStat.tpAmb = (Schemas_4_00.TAmb)Enum.Parse(typeof(Schemas_4_00.TAmb), item);
            consStat.versao = "4.00";
            consStat.xServ = Schemas_4_00.TConsStatServXServ.STATUS;

            string CoditemcUF = string.Format("Item{0}", codUF);
            if (!Enum.IsDefined(typeof(Schemas_4_00.TCodUfIBGE), CoditemcUF))
                throw new Exception("Código da UF do emissor inválido!");

            consStat.cUF = (Schemas_4_00.TCodUfIBGE)Enum.Parse(typeof(Schemas_4_00.TCodUfIBGE), CoditemcUF);

            XmlDocument xml = Serializacao.Serializar(consStat, "http://www.portalfiscal.inf.br/nfe");

            if (string.IsNullOrEmpty(xml.InnerXml))
                throw new Exception("Não foi possivel gerar o xml.");

            return xml;
        }

        private void ProcessarRetorno(XmlDocument xmlRetorno, out int codStatus,  out string motivo)
        {
            // Defaults guarantee both out values are assigned even when the response has neither
            // element.
            codStatus = 0;
            motivo = "";

            string cStat = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
            {
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;
                // A non-numeric cStat leaves codStatus at 0, which then gets the unavailability
                // message below.
                int.TryParse(cStat, out codStatus);
            }

            string xMotivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            // xMotivo is kept only when the status is 107. Any other code, including 0 for a
            // missing cStat, replaces it with the fixed text.
            motivo = xMotivo;

            //107 = Serviço em Operação
            if (codStatus != 107)
                motivo = "Não foi possível estabelecer comunicação com a Sefaz. " + Environment.NewLine +
                    "Para verificar a disponibilidade, acesse o portal da NF-e (https://www.nfe.fazenda.gov.br/portal/disponibilidade.aspx) e verifique a opção do seu estado.";
        }
    }
}
