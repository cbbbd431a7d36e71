/*
 * Cancellation runs in one pass: Cancelar_NFSe builds the request with Gera_Cancelamento and
 * serializes it to a file. It then reloads that XML, edits it, signs it, transmits it and hands
 * the reply to ProcessaRetorno. ProcessaRetorno writes the outcome into the same CAD_NFSe that
 * came in, so callers read the result there, not from a return value. The file on disk is the only
 * thing passed between the steps, and it is deleted once the reply has been processed.
 */
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssDSF_1_0.Serializacao.CancelamentoNFSe;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IssDSF_1_0
{
    /// <summary>
    /// Cancels an issued invoice at the DSF service, the way this provider's batch and queries are
    /// sent: the request is written to the cancellation folder, given the namespaces the service's
    /// schema expects, its Lote signed by Id, and sent through Transmissao.Cancelar. The reason
    /// goes as text (the description of the chosen MotivoCancelamento when no text was typed).
    /// </summary>
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ReqCancelamentoNFSe cancelamento = Gera_Cancelamento(nfse);

            // The name joins NumeroNota and CodEmpresas: note 15 of company 2 gives
            // cancelamento_nfse_15_2.xml, and FileMode.Create overwrites an earlier file of the
            // same note.
            string caminho = path_Arquivos.NFSe_Cancelamento + @"\" + String.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            XmlSerializer serializer = new XmlSerializer(typeof(ReqCancelamentoNFSe));
            Stream fs = new FileStream(caminho, FileMode.Create);
            serializer.Serialize(fs, cancelamento);
            fs.Close();

            // When the file is missing nothing is sent and the invoice is left as it was.
            if (File.Exists(caminho))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminho);
                // Both replacements are literal text matches on the declarations the serializer
                // writes; if the text differs, nothing is replaced. Each InnerXml assignment
                // reparses the whole document.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\" xmlns:tipos=\"http://localhost:8080/WsNFe2/tp\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"http://localhost:8080/WsNFe2/lote http://localhost:8080/WsNFe2/xsd/ReqCancelamentoNFSe.xsd\"");
                // Index 1 skips the XML declaration that XmlSerializer writes ahead of the root.
                // This runs before signing, so the signature covers the substituted text.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_cancelar_nfse, null);
                // Only elements named Lote are signed, referenced through their Id attribute (L123
                // for NFS-e 123).
                xmlDoc = assinar.Assinar(xmlDoc, new System.Collections.Generic.List<string>() { "Lote" }, "Id");
                xmlDoc.Save(caminho);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.Cancelar(xmlDoc);
                ProcessaRetorno(xmlRetorno, nfse);
                File.Delete(caminho);
            }
        }

        /// <summary>
        /// The answer's Sucesso flag tells whether the invoice was cancelled; otherwise each Codigo
        /// and its Descricao are recorded as an inconformity.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            // The cleaned text is what gets parsed; a reply that is still not well-formed makes
            // LoadXml throw, leaving nfse unchanged.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            // Only the first Sucesso counts, trimmed and compared without case, so " TRUE " means
            // success; a reply with no Sucesso takes the inconformity path.
            if (xmlRet.GetElementsByTagName("Sucesso").Count > 0
                && xmlRet.GetElementsByTagName("Sucesso")[0].InnerText.Trim().Equals("true", StringComparison.OrdinalIgnoreCase))
            {
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                nfse.DataCancelamento = DateTime.Now;
                return;
            }

            nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            nfse.SituacaoInfo = string.Empty;
            // With no Codigo element the invoice ends as Inconformidade with an empty
            // SituacaoInfo.
            int count = xmlRet.GetElementsByTagName("Codigo").Count;
            for (int i = 0; i < count; i++)
            {
                if (i > 0)
                    nfse.SituacaoInfo += Environment.NewLine;

                // Descricao is paired with Codigo by position: codes A and B with one description
                // X give "Erro:A | Mensagem:X", a new line, then "Erro:B | Mensagem:".
                string descricao = xmlRet.GetElementsByTagName("Descricao").Count > i ? xmlRet.GetElementsByTagName("Descricao")[i].InnerText : string.Empty;
                nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1}", xmlRet.GetElementsByTagName("Codigo")[i].InnerText, descricao);
            }
        }

        private ReqCancelamentoNFSe Gera_Cancelamento(CAD_NFSe nfse)
        {
            ReqCancelamentoNFSe cancelamento = new ReqCancelamentoNFSe();

            ReqCancelamentoNFSeCabecalho cabecalho = cancelamento.Cabecalho = new ReqCancelamentoNFSeCabecalho();
            // Convert.ToUInt16 throws for a code outside 0 to 65535, so no request is built.
            cabecalho.CodCidade = Convert.ToUInt16(nfse.Emi_CodigoTOM);
            cabecalho.CPFCNPJRemetente = nfse.Emi_CPF_CNPJ;
            cabecalho.transacao = true;

            tpLoteCancelamento lote = cancelamento.Lote = new tpLoteCancelamento();
            lote.Id = String.Format("L{0}", nfse.NumeroNFSe);

            tpNotaCancelamentoNFSe nota = new tpNotaCancelamentoNFSe();
            nota.Id = String.Format("N{0}", nfse.NumeroNFSe);
            // Hyphens are removed and the rest left-padded to nine digits: 1234-5 becomes
            // 000012345; longer values are not cut.
            nota.InscricaoMunicipalPrestador = nfse.Emi_Inscricao_Municipal.Replace("-", "").PadLeft(9, '0');
            nota.NumeroNota = ConversorHelper.Long(nfse.NumeroNFSe);
            nota.CodigoVerificacao = nfse.Codigo_Verificacao;
            // Typed text wins; only when it is null or empty is CodigoCancelamento cast to
            // MotivoCancelamento and its description sent, e.g. 3 sends the DuplicidadeNota
            // description.
            nota.MotivoCancelamento = !string.IsNullOrEmpty(nfse.MotivoCancelamento)
                ? nfse.MotivoCancelamento
                : ((MotivoCancelamento)nfse.CodigoCancelamento).RetornaDescricaoDoEnumerado(true);
            lote.Nota = new[] { nota };

            return cancelamento;
        }
    }
}
