/*
 * Builds the distribution XML for an issued note by placing the NFe from the send XML and the
 * protNFe from the consultation reply into a SOAP_Envelopes template chosen by version. The result
 * is either saved to disk, with the value returned by SalvarXML kept in XmlDistribuicao, or kept
 * only as an XML string. XmlEnvio and XmlRetConsulta must both hold parseable XML, or loading
 * throws.
 */
using System.Xml;
using Jalritor.NF_e.UtilNFe;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00;
using Jalritor.NF_e.Schemas;

namespace Jalritor.NF_e
{
    public class DistribuicaoNFe
    {
        /// <summary>
        /// Processar o documento de Distribuição
        /// </summary>
        /// <param name="nfe"></param>
        public void ProcessarDocumentoParaDistribuicao(NFe nfe)
        {
            var envioNFe = new XmlDocument();
            envioNFe.LoadXml(nfe.XmlEnvio);
            var retorno = new XmlDocument();
            retorno.LoadXml(nfe.XmlRetConsulta);
            var distribuicao = new XmlDocument();
            // The 4.00 flag picks which template the note is placed into.
            if (!nfe.TransmitirNFe4_00)
            {
                distribuicao.LoadXml(SOAP_Envelopes.NFE_Distribuicao);
            }
            else
            {
                distribuicao.LoadXml(SOAP_Envelopes.NFE_Distribuicao_4_00);
            }

            // inserindo a NFe
            if (distribuicao.GetElementsByTagName("NFe").Count > 0)
            {
                // If the send XML has no NFe element, the template's NFe is emptied instead of
                // keeping its placeholder content.
                string xmlEnvio = string.Empty;
                if (envioNFe.GetElementsByTagName("NFe").Count > 0)
                    xmlEnvio = envioNFe.GetElementsByTagName("NFe")[0].InnerXml;
                distribuicao.GetElementsByTagName("NFe")[0].InnerXml = xmlEnvio;
            }

            // inserindo o retorno
            if (distribuicao.GetElementsByTagName("protNFe").Count > 0)
            {
                // The protocol is handled the same way: a missing protNFe in the reply empties the
                // template's protNFe.
                string xmlRetorno = string.Empty;
                if (retorno.GetElementsByTagName("protNFe").Count > 0)
                    xmlRetorno = retorno.GetElementsByTagName("protNFe")[0].InnerXml;
                distribuicao.GetElementsByTagName("protNFe")[0].InnerXml = xmlRetorno;
            }


            if (nfe.XmlSalvarAquivo)
            {
                Patch_Arquivos path = new Patch_Arquivos(nfe.Ide_DataHoraEmissao, nfe.Path_Salvar);
                XmlHelper helper = new XmlHelper();
                // Model "55" is saved under the NF-e distribution folder, and every other model
                // under the NFC-e folder.
                if (nfe.Ide_ModeloDocumento == "55")
                    nfe.XmlDistribuicao = helper.SalvarXML(distribuicao, nfe.Ide_ChaveAcessoNFe, path.NFe_Distribuicao, Tipo_Prefixo_Arquivo_NFE.dist_);
                else
                    nfe.XmlDistribuicao = helper.SalvarXML(distribuicao, nfe.Ide_ChaveAcessoNFe, path.NFCe_Distribuicao, Tipo_Prefixo_Arquivo_NFE.dist_);
            }
            else
            {
                nfe.XmlDistribuicao = distribuicao.InnerXml;
            }
        }
    }
}
