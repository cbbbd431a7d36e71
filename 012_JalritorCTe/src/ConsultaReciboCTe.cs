/*
 * Reads a receipt-query response XML into a CT-e entity. The outer cStat and xMotivo give a first
 * result, and a protCTe element, when present, overrides them with its own status, protocol number
 * and receipt time. An authorized CT-e with a protocol is then handed to distribution.
 */
using Evvavex.Util;
using System;
using System.Xml;

namespace Jalritor.CT_e
{
    public class ConsultaReciboCTe
    {
        public void ProcessarRetorno(Entidade.CTe cte, XmlDocument xmlRetorno)
        {
            string cStat = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;
            string xMotivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            // Situacao is 3 when there is no protCTe and the outer cStat is neither 100 nor 104, 2
            // when authorized, and 1 when a protCTe's cStat is not 100.
            int status = 3;
            if (cStat.Equals("100") || cStat.Equals("104"))
                status = 2;

            XmlDocument protCTe = new XmlDocument();
            string nProt = null;
            string dhRecbto = null;
            if (xmlRetorno.GetElementsByTagName("protCTe").Count > 0)
            {
                XmlNode protNode = xmlRetorno.GetElementsByTagName("protCTe")[0];
                protCTe.LoadXml(protNode.InnerXml);
                if (protCTe.GetElementsByTagName("nProt").Count > 0)
                    nProt = protCTe.GetElementsByTagName("nProt")[0].InnerText;
                if (protCTe.GetElementsByTagName("dhRecbto").Count > 0)
                    dhRecbto = protCTe.GetElementsByTagName("dhRecbto")[0].InnerText;
                if (protCTe.GetElementsByTagName("cStat").Count > 0)
                    cStat = protCTe.GetElementsByTagName("cStat")[0].InnerText;
                // Only 100 counts here, so an outer 104 whose protCTe has no cStat of its own
                // keeps cStat 104 but ends with status 1.
                if (cStat.Equals("100"))
                    status = 2;
                else
                    status = 1;
                if (protCTe.GetElementsByTagName("xMotivo").Count > 0)
                    xMotivo = protCTe.GetElementsByTagName("xMotivo")[0].InnerText;
            }

            string motivo = string.Format("{0} - {1}", cStat, xMotivo);
            cte.cStat = cStat;
            cte.Protocolo = nProt;
            cte.Situacao = status;
            cte.Motivo = motivo;
            // Without a protCTe, dhRecbto stays null, TryParse fails, and the current local time
            // is stored instead.
            DateTime dhAutorizacao = DateTime.TryParse(dhRecbto, out dhAutorizacao) ? dhAutorizacao : DateTime.Now;
            cte.DataHoraAutorizacao = FormatHelper.DataHora(dhAutorizacao.ToString(), FormatHelper.FormatHoraMinuto.FORMAT_HH_MM);
            if (status == 2 && !string.IsNullOrEmpty(nProt))
            {
                DistribuicaoCTe distribuicao = new DistribuicaoCTe();
                distribuicao.ProcessarDocumentoParaDistribuicao(cte);
            }
        }
    }
}
