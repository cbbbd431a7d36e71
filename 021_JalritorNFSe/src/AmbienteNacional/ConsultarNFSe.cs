using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.AmbienteNacional.Entidades;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.AmbienteNacional
{
    /// <summary>
    /// Status of an NFS-e at the national API, asked by its access key (the national service has
    /// no batches: the status query is the query of the NFS-e), and the reading of the API's
    /// answer that the DPS submission shares.
    /// </summary>
    internal class ConsultarNFSe : Consultas
    {
        internal ConsultarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            if (string.IsNullOrWhiteSpace(nfse.ChaveAcessoNFSe))
                throw new NFSeCustomException("A NFS-e ainda não tem chave de acesso para ser consultada no Ambiente Nacional.");

            DPSResponse resposta = new Transmissao(_servicoNfse, certificado).ConsultarNFSe(nfse.ChaveAcessoNFSe);
            ProcessaRetorno(resposta, nfse, path_Arquivos);
        }

        /// <summary>
        /// Errors make the invoice an inconformity, one line per error; otherwise the NFS-e comes
        /// back: its access key and number are kept, its XML is kept on the invoice and saved to
        /// the distribution folder.
        /// </summary>
        internal static void ProcessaRetorno(DPSResponse resposta, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            if (resposta == null)
                throw new NFSeCustomException("Resposta do servidor NFS-e está vazia.");

            if (resposta.erros != null && resposta.erros.Any())
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                nfse.SituacaoInfo = string.Join(Environment.NewLine, resposta.erros.Select(e =>
                    string.Format("Erro:{0} | Mensagem:{1}{2}", e.codigo, e.descricao ?? e.mensagem,
                        string.IsNullOrEmpty(e.complemento) ? string.Empty : " | " + e.complemento)));
                return;
            }

            if (string.IsNullOrWhiteSpace(resposta.nfseXmlGZipB64))
                throw new NFSeCustomException("O Ambiente Nacional não retornou a NFS-e solicitada.");

            if (!string.IsNullOrWhiteSpace(resposta.chaveAcesso))
                nfse.ChaveAcessoNFSe = resposta.chaveAcesso;

            string xmlNfse = AjustaRetorno.RemoveCaracteresEspeciaisXML(Transmissao.DecompressGZipBase64ToXml(resposta.nfseXmlGZipB64));
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlNfse);

            XmlNode numero = doc.SelectSingleNode("//*[local-name()='nNFSe']");
            if (numero != null && !string.IsNullOrWhiteSpace(numero.InnerText))
                nfse.NumeroNFSe = numero.InnerText;

            nfse.RetornoXML = xmlNfse;
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            nfse.SituacaoInfo = "4 - Processado com Sucesso;";
            if (resposta.alertas != null && resposta.alertas.Any())
                nfse.SituacaoInfo += Environment.NewLine + string.Join(Environment.NewLine, resposta.alertas.Select(a => a.descricao ?? a.mensagem));

            doc.Save(Path.Combine(path_Arquivos.NFSe_Distribuicao, string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas)));
        }
    }
}
