/*
 * Cancels an issued NFS-e with the municipal service. Cancelar_NFSe builds an xmlCancelamentoNfpse
 * from the note and serializes it to a file under the cancellation folder. It then cleans and
 * signs the document, saves it again and posts it through a new Transmissao. ProcessaRetorno reads
 * the reply, which is either a JSON error body or XML, and updates the note's situation,
 * cancellation date, protocol and reason. The work file is deleted only after the reply has been
 * processed, so an exception earlier leaves it on disk.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Softplan_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NFS_e.Softplan_1_0
{
    internal class CancelarNFSe : Cancelar
    {
        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The file name carries the note number and company code; for example, note 15 of
            // company 3 gives cancelamento_nfse_15_3.xml.
            string filxmlCancelamento = Path.Combine(path_Arquivos.NFSe_Cancelamento, string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas));

            var xmlCancelamento = XMLHelper.SalvaClasseDiscoSerializadaXml<xmlCancelamentoNfpse>(filxmlCancelamento, GeraCancelamento(nfse));

            RemoveCaracteresEspeciais(ref xmlCancelamento);

            AssinaXMLEnvio(certificado, ref xmlCancelamento);

            // Saved again so the file on disk holds the cleaned, signed document that is sent.
            xmlCancelamento.Save(filxmlCancelamento);

            ProcessaRetorno(nfse, Cancelar(certificado, xmlCancelamento));

            File.Delete(filxmlCancelamento);
        }

        private void ProcessaRetorno(CAD_NFSe nfse, string retorno)
        {
            //Caso tenhamos uma mensagem de erro, para finalizar o tratamento retornamos.
            if (!retorno.Contains("xmlNfpse"))
            {
                ResponseError resp = ResponseError.Deserialize(retorno);
                if (resp.ContemErro)
                {
                    nfse.SituacaoInfo = resp.ToString();
                    return;
                }
            }

            // Reached when the reply contains xmlNfpse or when the JSON check found no error;
            // either way the text is loaded as XML.
            var xml = XMLHelper.CarregarXmlMemoria(retorno);

            if (xml.GetElementsByTagName("message").Count > 0)
            {
                var motivoErro = xml.GetElementsByTagName("message")[0].InnerText ?? "";
                // Only the already-cancelled message on a note not yet marked Cancelado counts as
                // a cancellation; the date is the local time and the protocol is set to the
                // verification code. Any other message, or that same message on a note already
                // cancelled, goes to SituacaoInfo.
                if (motivoErro.Equals("A Nota Fiscal já está com a situação cancelada.", StringComparison.OrdinalIgnoreCase)
                    && nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                    nfse.DataCancelamento = DateTime.Now;
                    nfse.ProtocoloCancelamento = nfse.Codigo_Verificacao;
                }
                else
                    nfse.SituacaoInfo = motivoErro;
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                // The success branch reads motivoCancelamento, codigoVerificacao and
                // dataCancelamento by index 0, so the reply has to carry each of them.
                nfse.MotivoCancelamento = xml.GetElementsByTagName("motivoCancelamento")[0].InnerText;
                nfse.ProtocoloCancelamento = xml.GetElementsByTagName("codigoVerificacao")[0].InnerText;
                var dataCancelamento = DateTime.Now;
                // When the text parses as a date, it becomes DataCancelamento.
                DateTime.TryParse(xml.GetElementsByTagName("dataCancelamento")[0].InnerText, out dataCancelamento);
                nfse.DataCancelamento = dataCancelamento;
            }
        }

        private xmlCancelamentoNfpse GeraCancelamento(CAD_NFSe nfse)
        {
            var xml = new xmlCancelamentoNfpse();
            xml.motivoCancelamento = nfse.MotivoCancelamento;
            // nuAedf takes the company's TokenNFSeEmpresa, the same value that issuing sends as
            // numeroAEDF.
            xml.nuAedf = nfse.TokenNFSeEmpresa;
            xml.nuNotaFiscal = nfse.NumeroNFSe;
            xml.codigoVerificacao = nfse.Codigo_Verificacao;
            return xml;
        }

        private string Cancelar(X509Certificate2 certificado, XmlDocument xml)
        {
            var transmissao = new Transmissao(_servicoNfse, certificado);
            return transmissao.Cancelar(xml);
        }

        private XmlDocument RemoveCaracteresEspeciais(ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml))
                return xml;
            // ChildNodes[1] is the second top-level node, which is the root element when the
            // document begins with an XML declaration. Only the root's children go to the HTML
            // character replacement, and an empty document is returned unchanged.
            TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);
            return xml;
        }

        private XmlDocument AssinaXMLEnvio(X509Certificate2 certificado, ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml))
                return xml;

            // Assinar is given the tag name codigoVerificacao and the lote-sending service type.
            // The caller ignores the returned document and keeps working on the instance it
            // passed.
            var tagsAux = new System.Collections.Generic.List<string>() { "codigoVerificacao" };
            var assinaturaNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, _servicoNfse);
            return assinaturaNfse.Assinar(xml, tagsAux, "");
        }
    }
}
