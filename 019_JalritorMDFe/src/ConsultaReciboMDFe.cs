/*
 * Asks the web service for the result of a previously submitted receipt (nRec) and writes the
 * outcome onto the MDFe. ConsultaReciboMDFE builds the request with GerarXml, wraps it with
 * CriarEnvelopeConsultaRecibo, then transmits and parses the reply in a loop that repeats while
 * the service answers 105. Each pass overwrites XmlRetConsulta, cStat, Protocolo, Situacao, Motivo
 * and DataHoraAutorizacao, so the last reply wins. An authorized reply with a protocol also builds
 * the distribution document from XmlRetConsulta.
 */
using System;
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using Jalritor.MDF_e.UtilMDFe;
using Evvavex.Util;
using Jalritor.MDF_e.Entidade;
using System.Threading;
using System.Linq;
using Jalritor.MDF_e.Schemas.leiauteConsReciMDFe_v3_00;
using Jalritor.MDF_e.Schemas;

namespace Jalritor.MDF_e
{
    public class ConsultaReciboMDFe
    {
        public MDFe ConsultaReciboMDFE(MDFe mdfe, X509Certificate2 certificado)
        {
            try
            {
                string url = WebServiceURL.DefineURLRecepcaoRetorno(mdfe);
                var xml = GerarXml(mdfe, url);
                var xmlCompleto = CriarEnvelopeConsultaRecibo(xml, mdfe.Ide_CodUFEmitente.ToString());
                // tentativas starts at 1, and each 105 reply adds 1 and sleeps 3 seconds. If every
                // reply is 105, there are five transmissions: the fifth raises it to 6, and a
                // final wait follows. Any other code sets 6 and exits after one pass.
                int tentativas = 1;
                do
                {
                    var transmissao = new Transmissao();
                    var xmlRetorno = transmissao.TransmitirMDFe(xmlCompleto, certificado, url, null);
                    // Must be set before ProcessarRetorno, because the distribution step reloads
                    // it to copy protMDFe.
                    mdfe.XmlRetConsulta = xmlRetorno.InnerXml;
                    ProcessarRetorno(mdfe, xmlRetorno);
                    if (mdfe.cStat.Equals("105"))
                    {
                        tentativas++; // Lote em Processamento Aguarda 3 seg e tenta consultar novamente
                        Thread.Sleep(3000);
                    }
                    else
                    {
                        tentativas = 6;
                    }

                } while (tentativas <= 5);

            }
            catch (Exception ex)
            {
                // The message becomes "Erro: " plus the exception text. The other fields keep what
                // the last completed pass wrote.
                mdfe.Motivo = "Erro: " + ex.Message;
            }
            return mdfe;
        }

        public XmlDocument GerarXml(MDFe mdfe, string url)
        {
            var consReciMDFe = new TConsReciMDFe();
            consReciMDFe.nRec = mdfe.nRec;
            var tpAmb = string.Format("Item{0}", mdfe.Ide_Ambiente);
            consReciMDFe.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), tpAmb);
            consReciMDFe.versao = "3.00";
            var xml = Serializacao.Serializar(consReciMDFe, "http://www.portalfiscal.inf.br/mdfe");
            if (xml.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");
            return xml;
        }

        private void ProcessarRetorno(MDFe mdfe, XmlDocument xmlRetorno)
        {
            string codStatus = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                codStatus = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string xMotivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            int situacao = (int)Tipo_Situacao_MDFe.Rejeitado;
            // Batch codes 100 or 104 give Autorizado. If a protMDFe exists, its own cStat replaces
            // both code and situation: 100 gives Autorizado, and anything else gives Processado.
            // Without protMDFe, 104 stays Autorizado with a null protocol, so no distribution is
            // built.
            if (codStatus.Equals("100") || codStatus.Equals("104"))  //"Lote Processado"
                situacao = (int)Tipo_Situacao_MDFe.Autorizado;

            var xmlRetProt = new XmlDocument();
            string protocolo = null;
            string dataHoraRecibo = null;
            if (xmlRetorno.GetElementsByTagName("protMDFe").Count > 0)
            {
                var xprotMDFe = xmlRetorno.GetElementsByTagName("protMDFe")[0];
                // Loads only the inner XML of the first protMDFe, so the lookups below see the
                // protocol contents rather than the whole reply.
                xmlRetProt.LoadXml(xprotMDFe.InnerXml);
                if (xmlRetProt.GetElementsByTagName("nProt").Count > 0)
                    protocolo = xmlRetProt.GetElementsByTagName("nProt")[0].InnerText;
                if (xmlRetProt.GetElementsByTagName("dhRecbto").Count > 0)
                    dataHoraRecibo = xmlRetProt.GetElementsByTagName("dhRecbto")[0].InnerText;
                if (xmlRetProt.GetElementsByTagName("cStat").Count > 0)
                    codStatus = xmlRetProt.GetElementsByTagName("cStat")[0].InnerText;
                if (codStatus.Equals("100"))
                    situacao = (int)Tipo_Situacao_MDFe.Autorizado;
                else
                    situacao = (int)Tipo_Situacao_MDFe.Processado;
                if (xmlRetProt.GetElementsByTagName("xMotivo").Count > 0)
                    xMotivo = xmlRetProt.GetElementsByTagName("xMotivo")[0].InnerText;
            }
            string pMotivo = string.Format("{0} - {1}", codStatus, xMotivo);

            // Atualiza
            mdfe.cStat = codStatus;
            mdfe.Protocolo = protocolo;
            mdfe.Situacao = situacao;
            mdfe.Motivo = pMotivo;
            DateTime dtRec;
            // An absent or unparsable dhRecbto falls back to the local clock.
            dtRec = DateTime.TryParse(dataHoraRecibo, out dtRec) ? dtRec : DateTime.Now;
            mdfe.DataHoraAutorizacao = FormatHelper.DataHora(dtRec, FormatHelper.FormatHoraMinuto.HM);

            // Processa o xml para Guardar em NFE
            if (situacao == (int)Tipo_Situacao_MDFe.Autorizado && !string.IsNullOrEmpty(protocolo))
            {
                var valid = new DistribuicaoMDFe();
                valid.ProcessarDocumentoParaDistribuicao(mdfe);

            }
        }

        /// <summary>
        /// Fixes versaoDados at "3.00" in addition to cUF. It removes the first child of the passed
        /// document, which changes the caller's document. Only an empty template string throws.
        /// </summary>
        public XmlDocument CriarEnvelopeConsultaRecibo(XmlDocument xml, string codUF)
        {

            if (SOAP_Envelopes.SOAP_ConsultaReciboMDFe.Count() == 0)
                throw new Exception("O envelope SOAP da Consulta Recibo MDF-e de envio não foi localizado");

            var xmlEnvelope = new XmlDocument();
            xmlEnvelope.LoadXml(SOAP_Envelopes.SOAP_ConsultaReciboMDFe);
            if (xmlEnvelope.GetElementsByTagName("cUF").Count > 0)
            {
                var cUF = xmlEnvelope.GetElementsByTagName("cUF")[0];
                cUF.InnerText = codUF;
            }
            if (xmlEnvelope.GetElementsByTagName("versaoDados").Count > 0)
            {
                var versao = xmlEnvelope.GetElementsByTagName("versaoDados")[0];
                versao.InnerText = "3.00";
            }
            if (xmlEnvelope.GetElementsByTagName("mdfeDadosMsg").Count > 0)
            {
                var xmlMDFe = xmlEnvelope.GetElementsByTagName("mdfeDadosMsg")[0];
                xml.RemoveChild(xml.FirstChild);
                xmlMDFe.InnerXml = xml.InnerXml;
            }

            return xmlEnvelope;
        }
    }

}
