using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Infisc_1_1.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Infisc_1_1
{
    /// <summary>
    /// Status of a batch sent to Infisc. The batch carries the NFS-e itself (its access key is
    /// made when it is built and kept as NumeroNFSe), so the batch's status is all there is to
    /// ask: the lot query and the status query are the same request, the batch code the
    /// transmission kept as NumeroProtocolo. There is no RPS to look an invoice up by, so that
    /// query stays the base one, which says it is not configured.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            pedidoStatusLote pedido = new pedidoStatusLote();
            pedido.CNPJ = nfse.Emi_CPF_CNPJ;
            pedido.cLote = nfse.NumeroProtocolo;

            string arquivo = path_Arquivos.NFSe_Consulta + "\\" + string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            XmlSerializer serializer = new XmlSerializer(typeof(pedidoStatusLote));
            Stream stream = new FileStream(arquivo, FileMode.Create);
            serializer.Serialize(stream, pedido);
            stream.Close();

            if (File.Exists(arquivo))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(arquivo);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
                doc.Save(arquivo);

                string retorno = new Transmissao(_servicoNfse, certificado, nfse).ConsultarSituacaoLote(doc);
                ProcessaRetorno_SituacaoLote(retorno, nfse);

                File.Delete(arquivo);
            }
        }

        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_SituacaoLote(nfse, certificado, path_Arquivos);
        }

        /// <summary>
        /// Read as the transmission's answer is: situation 100 is a processed batch; any other
        /// situation records its reasons (mot) as an inconformity.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse)
        {
            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            if (xmlRet.GetElementsByTagName("return").Count > 0)
                doc.LoadXml(AjustaRetorno.SubstituiCaracteresEspeciaisHTML(xmlRet.GetElementsByTagName("return")[0].InnerText));
            else if (xmlRet.GetElementsByTagName("obterCriticaLoteResponse").Count > 0)
                doc.LoadXml(xmlRet.GetElementsByTagName("obterCriticaLoteResponse")[0].InnerXml);

            if (doc.GetElementsByTagName("sit").Count == 0)
                return;

            if (doc.GetElementsByTagName("sit")[0].InnerText == "100")
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = doc.OuterXml;
                return;
            }

            nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            nfse.SituacaoInfo = string.Empty;
            XmlNodeList motivos = doc.GetElementsByTagName("mot");
            for (int i = 0; i < motivos.Count; i++)
            {
                if (i > 0)
                    nfse.SituacaoInfo += Environment.NewLine;
                nfse.SituacaoInfo += motivos[i].InnerText;
            }
        }
    }
}
