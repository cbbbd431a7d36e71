/*
 * Builds a cancellation request for an issued invoice and writes it as XML to a work file in the
 * cancellation folder. It then signs the InfPedidoCancelamento element with the certificate, sends
 * the signed document through Transmissao.Cancelar and reads the reply back into the invoice
 * entity. Gera_Cancelamento fills the request from the entity, Cancelar_NFSe handles the file and
 * the transmission, and ProcessaRetorno sets Situacao, DataCancelamento and SituacaoInfo from the
 * reply. The work file is deleted only after the reply has been processed, so an exception while
 * sending or parsing leaves it on disk.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Publica_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;

namespace Jalritor.NFS_e.Publica_1_0 {
    /// <summary>
    /// CLASSE PARA CANCELAMENTO NOTA SERVIÇO
    /// ENVIO SINCRONO (Publica, ABRASF 1.0 like the Recife provider; sent through
    /// Transmissao.Cancelar)
    /// </summary>
    internal class CancelarNFSe :Cancelar {

        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe) { }
        

        /// <summary>
        /// CANCELAMENTO NFSE
        /// </summary>
        /// <param name="nfse"></param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {          
            CancelarNfseEnvio cancela = Gera_Cancelamento(nfse);

            // The file name comes from NumeroNota and CodEmpresas, e.g. note 15 of company 3 gives
            // cancelamento_nfse_15_3.xml, and FileMode.Create overwrites an earlier file of the
            // same pair.
            string caminho = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string strFullNameFileOut = path_Arquivos.NFSe_Cancelamento + "\\" + caminho;

            XmlSerializer s = new XmlSerializer(typeof(CancelarNfseEnvio));

            Stream stream = new FileStream(strFullNameFileOut, FileMode.Create);
            StreamWriter _sw = new StreamWriter(stream, Encoding.UTF8);
            // Serializes straight into the file stream, which is closed before the file is
            // reloaded so the content is flushed to disk.
            s.Serialize(stream, cancela);
            stream.Close();

            if (File.Exists(strFullNameFileOut)) {
                XmlDocument XMLDocument = new XmlDocument();
                XMLDocument.PreserveWhitespace = false;
                XMLDocument.Load(strFullNameFileOut);

                // Replaces characters in the root's child nodes before signing, because any change
                // made after signing would break the signature.
                TextoHelper.SubstituiCaracteresHTML(XMLDocument.ChildNodes[1].ChildNodes);

                List<string> tagAssinatura = new List<string> { "InfPedidoCancelamento" };
                AssinarNFSe assinado = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps);
                // Signs each listed element, which the signature finds through its Id attribute,
                // set in Gera_Cancelamento as "C" plus the invoice number.
                XMLDocument = assinado.Assinar(XMLDocument, tagAssinatura, "Id");
                XMLDocument.Save(strFullNameFileOut);

                Transmissao transmissao = new Transmissao(
                        servicoNFSe: _servicoNfse,
                        certificado: certificado
                    );
                // Sends the signed in-memory document, not the saved file.
                string xmlRetorno = transmissao.Cancelar(XMLDocument);

                ProcessaRetorno(xmlRetorno, nfse);

                File.Delete(strFullNameFileOut);
            }
        }

        void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse) {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument retorno_XML = new XmlDocument();
            retorno_XML.LoadXml(xmlRetorno);

            string Data = string.Empty;
            // DataHora wins over DataHoraCancelamento, and only the first occurrence is read.
            if (retorno_XML.GetElementsByTagName("DataHora").Count > 0) {
                Data = retorno_XML.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (retorno_XML.GetElementsByTagName("DataHoraCancelamento").Count > 0) {
                Data = retorno_XML.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (Data != string.Empty) {
                // Any date marks the invoice cancelled, and a date that cannot be parsed falls
                // back to the current time.
                nfse.DataCancelamento = DateTime.TryParse(Data, out DateTime date) ? date : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else if (retorno_XML.GetElementsByTagName("Codigo").Count > 0 ) {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                for (int i = 0, len_i = retorno_XML.GetElementsByTagName("Codigo").Count; i < len_i; i++) {
                    string erro_codigo = retorno_XML.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Codigo, Mensagem and Correcao are paired by position; when there is no
                    // Correcao at index i, it stays empty.
                    string erro_mensagem = retorno_XML.GetElementsByTagName("Mensagem")[i].InnerText;
                    string erro_correcao = "";
                    if (retorno_XML.GetElementsByTagName("Correcao").Count > i)
                        erro_correcao = retorno_XML.GetElementsByTagName("Correcao")[i].InnerText;

                    // A reply with code E79 is recorded as Cancelado with the current time, and
                    // its error text is still appended below.
                    if (erro_codigo.Equals("E79")) {
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado) {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // SituacaoInfo is appended to and never reset; each later error starts on a
                    // new line, e.g. two errors give "Erro:E1 | ..." and "Erro:E2 | ..." on
                    // separate lines.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro_codigo, erro_mensagem, erro_correcao);
                }
            }
        }

        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse) {
            CancelarNfseEnvio cancela = new CancelarNfseEnvio();
            cancela.Pedido = new tcPedidoCancelamento();
            cancela.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();
            tcInfPedidoCancelamento pedidoCancelaNFSe = cancela.Pedido.InfPedidoCancelamento;
            pedidoCancelaNFSe.CodigoCancelamento = nfse.CodigoCancelamento.ToString();
            // For NumeroNFSe "123" the Id is "C123", the value the signature refers to.
            pedidoCancelaNFSe.Id = string.Format("C{0}", nfse.NumeroNFSe);

            tcIdentificacaoNfse tcIdentNFSe = pedidoCancelaNFSe.IdentificacaoNfse = new tcIdentificacaoNfse();
            tcIdentNFSe.Cnpj = nfse.Emi_CPF_CNPJ;
            tcIdentNFSe.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            tcIdentNFSe.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            tcIdentNFSe.Numero = nfse.NumeroNFSe;

            return cancela;
        }


    }
}
