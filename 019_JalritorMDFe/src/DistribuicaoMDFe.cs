using System.Xml;
using System.Security.Cryptography.X509Certificates;
using Jalritor.MDF_e.UtilMDFe;
using Jalritor.MDF_e.Entidade;

namespace Jalritor.MDF_e
{
    public class DistribuicaoMDFe
    {

        public DistribuicaoMDFe()
        {
        }

        /// <summary>
        /// Merges the signed MDFe from XmlEnvio with the protocol from XmlRetConsulta into the
        /// distribution template; both properties must hold valid XML, or LoadXml throws.
        /// </summary>
        public void ProcessarDocumentoParaDistribuicao(MDFe mdfe)
        {
            // Processa o documento para Distribuição
            // Carregar o xml do MDFE assinado Enviado
            var xmlMDFe = new XmlDocument();
            xmlMDFe.LoadXml(mdfe.XmlEnvio);
            // Carregar o xml com dados do Protocolo do MDFE
            var xmlProt = new XmlDocument();
            xmlProt.LoadXml(mdfe.XmlRetConsulta);
            // Carregar o xml do MDFE para Distribuição
            var xmlDistMDFe = new XmlDocument();
            xmlDistMDFe.LoadXml(SOAP_Envelopes.MDFe_Distribuicao);
            // Colocar o conteúdo MDFe em Distribuição
            if (xmlDistMDFe.GetElementsByTagName("MDFe").Count > 0)
            {
                var nMDFe = string.Empty;
                if (xmlMDFe.GetElementsByTagName("MDFe").Count > 0)
                    nMDFe = xmlMDFe.GetElementsByTagName("MDFe")[0].InnerXml;
                // Only InnerXml is copied, so the template keeps its own MDFe element and
                // attributes while taking the signed content.
                xmlDistMDFe.GetElementsByTagName("MDFe")[0].InnerXml = nMDFe;
            }
            // Obter o nó do MDFe e colocar junto aos dados do protocolo de autorização
            if (xmlDistMDFe.GetElementsByTagName("protMDFe").Count > 0)
            {
                var nProtMDFe = string.Empty;
                if (xmlProt.GetElementsByTagName("protMDFe").Count > 0)
                    nProtMDFe = xmlProt.GetElementsByTagName("protMDFe")[0].InnerXml;
                xmlDistMDFe.GetElementsByTagName("protMDFe")[0].InnerXml = nProtMDFe;
            }
            if (mdfe.XmlSalvarAquivo)
            {
                // Unlike cancellation, the storage path is built from the issue date.
                var patch = new Patch_Arquivos(mdfe.Ide_DataHoraEmissao);
                var helper = new XmlHelper();
                mdfe.XmlDistribuicao = helper.SalvarXML(xmlDistMDFe, mdfe.Ide_ChaveAcessoMDFe, patch.MDFe_Distribuicao, Tipo_Prefixo_Arquivo_MDFE.dist_);
            }
            else
            {
                mdfe.XmlDistribuicao = xmlDistMDFe.InnerXml;
            }
        }
    }
}
