using System.Xml;
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.UtilCTe;

namespace Jalritor.CT_e
{
    /// <summary>
    /// Builds the distribution document of an authorised CT-e (cteProc, or cteOSProc for model 67):
    /// the signed document from XmlEnvio with the protCTe of the service's reply in XmlRetConsulta.
    /// It is saved under the month's distribution folder when XmlSalvarAquivo is set, otherwise kept
    /// in XmlDistribuicao.
    /// </summary>
    public class DistribuicaoCTe
    {
        public void ProcessarDocumentoParaDistribuicao(CTe cte)
        {
            var os = cte.Ide_ModeloDocumento == "67";
            var tagDocumento = os ? "CTeOS" : "CTe";

            var xmlCTe = new XmlDocument();
            xmlCTe.LoadXml(cte.XmlEnvio);

            var xmlProt = new XmlDocument();
            xmlProt.LoadXml(cte.XmlRetConsulta);

            var xmlDist = new XmlDocument();
            xmlDist.LoadXml(os ? SOAP_Envelopes.SOAP_DistribuicaoOS : SOAP_Envelopes.SOAP_Distribuicao);

            if (xmlDist.GetElementsByTagName(tagDocumento).Count > 0 && xmlCTe.GetElementsByTagName(tagDocumento).Count > 0)
            {
                var documento = (XmlElement)xmlCTe.GetElementsByTagName(tagDocumento)[0];
                var destino = (XmlElement)xmlDist.GetElementsByTagName(tagDocumento)[0];
                destino.SetAttribute("versao", documento.GetAttribute("versao"));
                destino.InnerXml = documento.InnerXml;
            }

            if (xmlDist.GetElementsByTagName("protCTe").Count > 0 && xmlProt.GetElementsByTagName("protCTe").Count > 0)
                xmlDist.GetElementsByTagName("protCTe")[0].InnerXml = xmlProt.GetElementsByTagName("protCTe")[0].InnerXml;

            if (cte.XmlSalvarAquivo)
            {
                var patch = new Patch_Arquivos(cte.Ide_DataHoraEmissao, cte.Path_Salvar);
                cte.XmlDistribuicao = new XmlHelper().SalvarXML(xmlDist, cte.Ide_ChaveAcessoCTe, patch.CTe_Distribuicao, Tipo_Prefixo_Arquivo_CTE.dist_);
            }
            else
            {
                cte.XmlDistribuicao = xmlDist.InnerXml;
            }
        }
    }
}
