/*
 * Asks the CT-e 4.00 status service for the emitter's state and environment, and reports the
 * answer through two out parameters instead of a CTe. Consultar builds a TConsStatServ request
 * with GerarXml, wraps it in the SOAP envelope, forces TLS 1.2, validates and transmits it, and
 * ProcessarRetorno then reads cStat and xMotivo. Any exception along the way becomes codStatus 5
 * with the exception message.
 */
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.Schemas.CTe_4_00.consStatServCTe_v4_00;
using Jalritor.CT_e.UtilCTe;
using System;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.CT_e.ConsultaStatusServico_4_00
{
    public class ConsultaStatusServico_4_00
    {
        /// <summary>
        /// Both out values are always assigned, either from the reply or from the catch.
        /// </summary>
        public void Consultar(CTe cte, X509Certificate2 certificado, out int codStatus, out string motivo)
        {
            try
            {
                var urlWebService = WebServiceURL_4_00.DefineURLConsultaStatus(cte);

                var xml = GerarXml(cte.Ide_CodUFEmitente.ToString(), cte.Ide_Ambiente);

                var xmlEnvio = CriarEnvelopeConsultaStatus(xml, cte.Ide_CodUFEmitente);

                // ServicePointManager.SecurityProtocol is process-wide. Setting it here also
                // affects later connections made in the same process, not only this call.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                ValidarXml_4_00.ValidarXMLStatusServico(xmlEnvio);

                var xmlRetorno = new Transmissao().TransmitirCTE(xmlEnvio, certificado, urlWebService, null);

                ProcessarRetorno(xmlRetorno, out codStatus, out motivo);
            }
            catch (Exception ex)
            {
                // Callers get 5 for any local failure. A reply without a usable cStat gives 0
                // instead; see ProcessarRetorno.
                codStatus = 5;
                motivo = ex.Message;
            }
        }

        /// <summary>
        /// Works the same way as the consultation envelope: the request's first child (expected to
        /// be the declaration) is dropped, and the rest goes into cteDadosMsg of the loaded
        /// template.
        /// </summary>
        public XmlDocument CriarEnvelopeConsultaStatus(XmlDocument xml, int codUF)
        {
            if (SOAP_Envelopes.CTeStatusServicoV4.Count() == 0)
            {
                throw new Exception("O envelope SOAP da Consulta Status do Serviço não foi localizado");
            }
            else
            {
                var arqNodes = new XmlDocument();
                arqNodes.LoadXml(SOAP_Envelopes.CTeStatusServicoV4);
                if (arqNodes.GetElementsByTagName("cteDadosMsg").Count > 0)
                {
                    var nodeEnvio = arqNodes.GetElementsByTagName("cteDadosMsg")[0];
                    xml.RemoveChild(xml.FirstChild);
                    nodeEnvio.InnerXml = xml.InnerXml;
                }
                return arqNodes;
            }
        }

        /// <summary>
        /// IsDefined is checked before Parse so that a bad environment or UF gives its own message
        /// instead of Enum.Parse's error. For example, ambiente 1 and codUF "35" look up "Item1"
        /// and "Item35". The match is on the exact member name.
        /// </summary>
        public XmlDocument GerarXml(string codUF, int ambiente)
        {
            var tConsStatServ = new TConsStatServ();

            var itemAmbiente = string.Format("Item{0}", ambiente);
            if (!Enum.IsDefined(typeof(ServiceEnvironmentType), itemAmbiente))
            {
                throw new Exception("Tipo do Ambiente inválido!");
            }
            tConsStatServ.tpAmb = (ServiceEnvironmentType)Enum.Parse(typeof(ServiceEnvironmentType), itemAmbiente);

            tConsStatServ.versao = "4.00";
            tConsStatServ.xServ = "STATUS";

            var itemUF = string.Format("Item{0}", codUF);
            if (!Enum.IsDefined(typeof(TCodUfIBGE), itemUF))
            {
                throw new Exception("UF do emitente inválido!");
            }
            tConsStatServ.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), itemUF);

            var xml = Serializacao.Serializar(tConsStatServ, "http://www.portalfiscal.inf.br/cte");
            if (string.IsNullOrEmpty(xml.InnerXml))
            {
                throw new Exception("Não foi possivel gerar o xml.");
            }
            return xml;
        }

        /// <summary>
        /// codStatus stays 0 when cStat is missing or not numeric, because TryParse writes 0 on
        /// failure. motivo stays "" when there is no xMotivo.
        /// </summary>
        private void ProcessarRetorno(XmlDocument xmlRetorno, out int codStatus, out string motivo)
        {
            codStatus = 0;
            motivo = "";
            string cStat = string.Empty;

            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
            {
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;
                int.TryParse(cStat, out codStatus);
            }

            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                motivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;
        }
    }
}
