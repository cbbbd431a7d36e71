/*
 * Builds a cancellation request for one issued note, writes it to an XML file, rewrites its
 * namespaces, signs the request element, sends it and records the reply on the same note.
 * Cancelar_NFSe drives the sequence: Gera_Cancelamento fills the serializable request from the
 * CAD_NFSe. The file on disk is reloaded into an XmlDocument for text-level edits and signing.
 * ProcessaRetorno then reads the reply back into the CAD_NFSe, setting Situacao, DataCancelamento
 * and SituacaoInfo. The temporary XML is deleted only after the reply has been processed, so an
 * exception before that leaves the file in the cancellation folder.
 */
using System;
using System.Xml;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssNet_1_0.Serializacao;
using servico_cancelar_nfse_envio = Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_cancelar_nfse_envio;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssNet_1_0
{
    /// <summary>
    /// The service description goes to the base Cancelar, and the inherited _servicoNfse field is
    /// what Transmissao receives below.
    /// </summary>
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }
        #region Cancelar_NFSe
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            servico_cancelar_nfse_envio.CancelarNfseEnvio cancelar = Gera_Cancelamento(nfse);

            // The name combines NumeroNota and CodEmpresas, e.g. note 15 of company 3 gives
            // cancelamento_nfse_15_3.xml in the NFSe_Cancelamento folder. FileMode.Create below
            // overwrites a leftover file of that name.
            string nomeArquivo = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoXml = path_Arquivos.NFSe_Cancelamento + "\\" + nomeArquivo;

            var serializer = new XmlSerializer(typeof(servico_cancelar_nfse_envio.CancelarNfseEnvio));
            var stream = new FileStream(caminhoXml, FileMode.Create);
            var writer = new StreamWriter(stream, System.Text.Encoding.UTF8);
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            // Registering the tc prefix makes the serializer write the complex-type elements as
            // tc:..., which is the name the signing step looks for (tc:InfPedidoCancelamento).
            ns.Add("tc", "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd");

            serializer.Serialize(stream, cancelar, ns);
            stream.Close();

            // When the serialized file is not there, the method returns without sending anything
            // or changing the note.
            if (File.Exists(caminhoXml))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(caminhoXml);

                // These edits work on the whole markup as text. They drop the xsi and xsd
                // declarations the serializer adds, turn the default namespace into the p1 prefix,
                // and prefix both the opening and closing root tags to match. Each InnerXml
                // assignment reparses the document, so every replacement must leave well-formed
                // XML.
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                doc.InnerXml = doc.InnerXml.Replace("xmlns=\"http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_cancelar_nfse_envio.xsd\"", "xmlns:p1=\"http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_cancelar_nfse_envio.xsd\"");
                doc.InnerXml = doc.InnerXml.Replace("CancelarNfseEnvio", "p1:CancelarNfseEnvio");

                // ChildNodes[1] is taken as the root element, after the XML declaration the
                // serializer writes. Its children are cleaned before signing, because any change
                // made after signing would not be covered by the signature.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                List<string> listaDeNos = new List<string>() { "tc:InfPedidoCancelamento" };
                // Assinar receives the element names to sign and the name of their id attribute.
                // Gera_Cancelamento sets that id to C followed by the NFSe number.
                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);

                doc = assinarNFSe.Assinar(doc, listaDeNos, "id");
                // The signed document is saved back before sending, so the file holds exactly what
                // is transmitted until it is deleted.
                doc.Save(caminhoXml);

                Transmissao transmissao = new Transmissao(this._servicoNfse, certificado);
                string xmlRetorno = transmissao.Cancelar(doc);

                // The method returns nothing; callers read the outcome from the fields
                // ProcessaRetorno sets on nfse.
                this.ProcessaRetorno(xmlRetorno, nfse);

                File.Delete(caminhoXml);
            }
        }

        /// <summary>
        /// A date found in DataHora, or failing that in DataHoraCancelamento, marks the note
        /// Cancelado; if that text does not parse, DateTime.Now is used instead. Any Codigo element
        /// then switches the state to Inconformidade and appends one Erro | Mensagem | Correção
        /// line per code. The exception is E079, which sets the state back to Cancelado and stays
        /// in effect through the later codes.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            string dataCancelamento = string.Empty;
            if (doc.GetElementsByTagName("DataHora").Count > 0)
            {
                dataCancelamento = doc.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (doc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataCancelamento = doc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (dataCancelamento != string.Empty)
            {
                DateTime dtaux;
                nfse.DataCancelamento = DateTime.TryParse(dataCancelamento, out dtaux) ? dtaux : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            // A Codigo overrides a Cancelado state set just above. For example, a reply with a
            // DataHora and one non-E079 Codigo ends as Inconformidade but keeps the parsed
            // DataCancelamento.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                int count = doc.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < count; i++)
                {
                    string codigo = doc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Mensagem is read by the same index as Codigo, assuming the lists line up
                    // one to one; Correcao is read from the same message as the Codigo.
                    string mensagem = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    string correcao = "";
                    // Correcao is searched only inside the Codigo's parent element, so a message
                    // without one gets an empty correction.
                    XmlElement mensagemRetorno = doc.GetElementsByTagName("Codigo")[i].ParentNode as XmlElement;
                    if (mensagemRetorno != null && mensagemRetorno.GetElementsByTagName("Correcao").Count > 0)
                        correcao = mensagemRetorno.GetElementsByTagName("Correcao")[0].InnerText;

                    // E079 is treated as already cancelled: the note becomes Cancelado, dated now
                    // when the reply carries no cancellation date.
                    if (codigo.Equals("E079"))
                    {
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (dataCancelamento == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        } 
                    }

                    // SituacaoInfo is appended to, not reset, so text already on the note stays in
                    // front of the first error line.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }
            }
        }

        /// <summary>
        /// The request id is C plus NumeroNFSe, e.g. NFSe 1234 gives C1234; this is the attribute
        /// Assinar signs by.
        /// </summary>
        private servico_cancelar_nfse_envio.CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            servico_cancelar_nfse_envio.CancelarNfseEnvio cancelar = new servico_cancelar_nfse_envio.CancelarNfseEnvio();

            cancelar.Pedido = new servico_cancelar_nfse_envio.tcPedidoCancelamento();
            cancelar.Pedido.InfPedidoCancelamento = new servico_cancelar_nfse_envio.tcInfPedidoCancelamento();

            servico_cancelar_nfse_envio.tcInfPedidoCancelamento infPedido = cancelar.Pedido.InfPedidoCancelamento;
            infPedido.CodigoCancelamento = nfse.CodigoCancelamento.ToString();
            infPedido.id = string.Format("C{0}", nfse.NumeroNFSe);
            servico_cancelar_nfse_envio.tcIdentificacaoNfse infPedidoIdentificacaoNFSe = infPedido.IdentificacaoNfse = new servico_cancelar_nfse_envio.tcIdentificacaoNfse();
            infPedidoIdentificacaoNFSe.Cnpj = nfse.Emi_CPF_CNPJ;
            infPedidoIdentificacaoNFSe.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            infPedidoIdentificacaoNFSe.Numero = nfse.NumeroNFSe;

            // Only a tipopAmbiente of 1 sends the issuer's IBGE municipality code; any other value
            // sends the fixed code below.
            if (nfse.tipopAmbiente == 1)
                infPedidoIdentificacaoNFSe.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            else
                infPedidoIdentificacaoNFSe.CodigoMunicipio = 999; // Codigo padra quando é em homologação

            return cancelar;
        }
        #endregion
    }
}
