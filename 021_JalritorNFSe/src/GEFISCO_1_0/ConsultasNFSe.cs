using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.GEFISCO_1_0
{
    /// <summary>
    /// The GEFISCO service records the note and answers with it in the same call, so the invoice
    /// of an RPS is read from that answer, kept on the invoice as RetornoXML: its number,
    /// verification code and the note itself, saved to the distribution folder. The service has
    /// no batches, so the batch queries stay the base ones.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            if (string.IsNullOrWhiteSpace(nfse.RetornoXML))
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(AjustaRetorno.RemoveCaracteresEspeciaisXML(nfse.RetornoXML));

            XmlNode nota = doc.GetElementsByTagName("Nota").Count > 0 ? doc.GetElementsByTagName("Nota")[0] : null;
            XmlNode numero = nota == null ? null : XMLHelper.FindNode(nota.ChildNodes, "iNota");
            if (numero == null || string.IsNullOrWhiteSpace(numero.InnerText))
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));

            XmlNode tomador = XMLHelper.FindNode(nota.ChildNodes, "sCPFTomador");
            if (tomador != null && !string.IsNullOrEmpty(tomador.InnerText) && !tomador.InnerText.Equals(nfse.Cli_CPF_CNPJ))
                throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));

            nfse.NumeroNFSe = numero.InnerText;
            XmlNode codigo = XMLHelper.FindNode(nota.ChildNodes, "sCodigoVerificador");
            if (codigo != null && !string.IsNullOrEmpty(codigo.InnerText))
                nfse.Codigo_Verificacao = codigo.InnerText;

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            nfse.SituacaoInfo = "4 - Processado com Sucesso;";

            XmlDocument notaXml = new XmlDocument();
            notaXml.LoadXml(nota.OuterXml);
            notaXml.Save(path_Arquivos.NFSe_Distribuicao + @"\" + string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas));
        }
    }
}
