using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.GEFISCO_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.GEFISCO_1_0
{
    /// <summary>
    /// Cancels a recorded note at the GEFISCO service: the same note is sent again with
    /// sSituacao "C" through Transmissao.CancelarNota. The answer's note in situation "C" marks
    /// the invoice cancelled; otherwise the service's message is the inconformity.
    /// </summary>
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            LeRPSeGravaNota envio = TransmitirNFSe.GeraNota(nfse, "C");
            envio.tNota.Nota[0].sObservacao1 = nfse.MotivoCancelamento;

            string arquivo = path_Arquivos.NFSe_Cancelamento + "\\" + string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            XmlDocument doc = TransmitirNFSe.Salvar(envio, arquivo);

            string retorno = new Transmissao(_servicoNfse, certificado).CancelarNota(doc);

            XmlDocument xmlRetorno = new XmlDocument();
            xmlRetorno.LoadXml(AjustaRetorno.RemoveCaracteresEspeciaisXML(retorno));

            if (xmlRetorno.GetElementsByTagName("sSituacao").Count > 0 && xmlRetorno.GetElementsByTagName("sSituacao")[0].InnerText.Trim() == "C")
            {
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                nfse.DataCancelamento = DateTime.Now;
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                nfse.SituacaoInfo = xmlRetorno.GetElementsByTagName("sRetorno").Count > 0 ? xmlRetorno.GetElementsByTagName("sRetorno")[0].InnerText : string.Empty;
            }
        }
    }
}
