/*
 * Checks whether the issuer state's MDF-e web service is answering, and returns the reply's status
 * code and message through out parameters. Consultar builds the request with GerarXml, wraps it
 * with CriarEnvelopeConsultaStatus, transmits it and reads cStat and xMotivo with
 * ProcessarRetorno.
 */
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using Jalritor.MDF_e.UtilMDFe;
using System;
using Jalritor.MDF_e.Entidade;
using Jalritor.MDF_e.Schemas;
using System.Linq;
using Jalritor.MDF_e.Schemas.leiauteConsStatServMDFe_v3_00;

namespace Jalritor.MDF_e
{
    public class ConsultaStatusServico
    {
        
        /// <summary>
        /// Never throws. Any exception sets codStatus to 5 and motivo to the exception message, so
        /// callers must tell that value apart from a real service code.
        /// </summary>
        public void Consultar(MDFe mdfe, X509Certificate2 certificado, out int codStatus, out string motivo)
        {
            try
            {
                string url = WebServiceURL.DefineURLConsultaStatus(mdfe);

                var xml = this.GerarXml(mdfe.Ide_Ambiente);
                var xmlCompleto = this.CriarEnvelopeConsultaStatus(xml, mdfe.Ide_CodUFEmitente);

                // Para o estado do Mato Grosso (51), utiliza os protocolos TLS
                if(mdfe.Ide_CodUFEmitente == 51)
                {
                    // Assigns the process-wide ServicePointManager setting, so it stays in effect
                    // for every later connection in the process, not only this request or this
                    // state.
                    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls;
                }

                var transmissao = new Transmissao();
                var xmlRetorno = transmissao.TransmitirMDFe(xmlCompleto, certificado, url, null);
                this.ProcessarRetorno(xmlRetorno, out codStatus, out motivo);
            }
            catch (Exception e)
            {
                codStatus = 5;
                motivo = e.Message;
            }
        }

        /// <summary>
        /// Sets cUF to the given code and versaoDados to "3.00", then places the request inside
        /// mdfeDadosMsg. Before that, it removes the first child of the passed document, which
        /// changes the caller's document. Only an empty template string throws; missing tags are
        /// skipped.
        /// </summary>
        public XmlDocument CriarEnvelopeConsultaStatus(XmlDocument xml, int codUF)
        {
            if (SOAP_Envelopes.SOAP_ConsultaStatusServico.Count() == 0)
                throw new Exception("O envelope SOAP da Consulta Status do Serviço não foi localizado");
            var xmlEnvelope = new XmlDocument();
            xmlEnvelope.LoadXml(SOAP_Envelopes.SOAP_ConsultaStatusServico);
            if (xmlEnvelope.GetElementsByTagName("cUF").Count > 0)
            {
                var cUF = xmlEnvelope.GetElementsByTagName("cUF")[0];
                cUF.InnerText = codUF.ToString();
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

        /// <summary>
        /// Gerar o xml para Consulta de Status do Serviço
        /// </summary>
        /// <param name="ambiente">1-Produção, 2-Homologação</param>
        /// <returns>Xml gerado</returns>
        public XmlDocument GerarXml(int ambiente)
        {
            var consSitMDFe = new TConsStatServ();
            var tpAmb = string.Format("Item{0}", ambiente);
            // ambiente 1 becomes "Item1". A value with no matching TAmb member is rejected here
            // with a clear message instead of an Enum.Parse error.
            if (!Enum.IsDefined(typeof(TAmb), tpAmb))
                throw new Exception("Tipo do Ambiente inválido!");
            consSitMDFe.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), tpAmb);
            consSitMDFe.versao = "3.00";
            consSitMDFe.xServ = consSitMDFe.xServ;
            var xml = Serializacao.Serializar(consSitMDFe, "http://www.portalfiscal.inf.br/mdfe");
            if (string.IsNullOrEmpty(xml.InnerXml))
                throw new Exception("Não foi possivel gerar o xml.");
            return xml;
        }

        /// <summary>
        /// Processar o xml de retorno recebido na requisição
        /// </summary>
        private void ProcessarRetorno(XmlDocument xmlRetorno, out int codStatus, out string motivo)
        {
            // codStatus stays 0 when cStat is missing or not an integer, because TryParse writes 0
            // on failure. motivo stays empty when xMotivo is missing. Only the first of each tag
            // in the reply is read.
            codStatus = 0;
            motivo = "";

            // Status e Motivo
            string _status = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
            {
                _status = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;
                int.TryParse(_status, out codStatus);
            }
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                motivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;
        }
    }
}
