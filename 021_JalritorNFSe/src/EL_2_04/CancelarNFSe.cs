/*
 * Builds a cancellation request for an issued service invoice, writes it as XML to a file in the
 * cancellation folder, reloads and signs it with the certificate, sends it, and applies the reply
 * to the same invoice record. Gera_Cancelamento turns the CAD_NFSe into the request object.
 * Cancelar_NFSe handles the file, signing and transmission. ProcessaRetorno reads the reply and
 * changes Situacao, DataCancelamento and SituacaoInfo on the CAD_NFSe passed in. The request file
 * is deleted only after the reply has been processed.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.EL_2_04.Serializacao;
using Evvavex.Util;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.EL_2_04
{
    class CancelarNFSe : Cancelar
    {
        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {

        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelarNfseEnvio = Gera_Cancelamento(nfse);

            // The name is built from the note number and the company, e.g. NumeroNota "123" and
            // CodEmpresas 4 give "cancelamento_nfse_123_4.xml". FileMode.Create below overwrites
            // an earlier file with the same name.
            String NomeArquivoCanc = "cancelamento_nfse_" + nfse.NumeroNota + "_" + nfse.CodEmpresas + ".xml";

            // A backslash is appended here, so NFSe_Cancelamento is expected to be a folder path
            // without a trailing separator.
            String vArquivoCanc = path_Arquivos.NFSe_Cancelamento + "\\" + NomeArquivoCanc;

            XmlSerializer ser = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream stream = new FileStream(vArquivoCanc, FileMode.Create);
            StreamWriter streamWriter = new StreamWriter(stream, Encoding.UTF8);
            XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
            // The "ns1" prefix chosen here has to match the qualified tag name
            // "ns1:InfPedidoCancelamento" that is handed to the signer below.
            namespaces.Add("ns1", "http://www.abrasf.org.br/nfse.xsd");
            // The serializer writes straight to the FileStream, and closing it on the next line
            // flushes the content before the file is loaded again.
            ser.Serialize(stream, cancelarNfseEnvio, namespaces);
            stream.Close();


            if (System.IO.File.Exists(vArquivoCanc))//se existe, le o arquivo
            {
                var xmlDoc = new XmlDocument();
                // Whitespace is kept so that the signed content is exactly what is saved and
                // transmitted afterwards.
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(vArquivoCanc);
                // Only a declaration written exactly as <?xml version="1.0"?> is removed; a
                // declaration that also carries an encoding attribute does not match.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                // Character substitution runs over the nodes under the document's second top-level
                // node.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                List<string> lstTag = new List<string> { "ns1:InfPedidoCancelamento" };

                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);

                // Each element named in lstTag is signed, with its "Id" attribute as the
                // reference; Gera_Cancelamento sets that Id to "C" followed by NumeroNFSe.
                xmlDoc = assinar.Assinar(xmlDoc, lstTag, "Id");

                // The signed document is written back to the same file before it is sent, so the
                // file matches what is transmitted.
                xmlDoc.Save(vArquivoCanc);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                var retorno = transmissao.Cancelar(xmlDoc);

                // The invoice object is updated in place; nothing is returned.
                ProcessaRetorno(retorno, nfse);

                System.IO.File.Delete(vArquivoCanc);

            }

        }

        /// <summary>
        /// Tags are matched by their full qualified name, so a prefixed element such as
        /// "ns2:Codigo" in the reply would not be found.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            string vDataHora = string.Empty;

            // DataHora takes precedence, and DataHoraCancelamento is only read when no DataHora
            // exists.
            if (xmlDoc.GetElementsByTagName("DataHora").Count > 0)
            {
                vDataHora = xmlDoc.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (xmlDoc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                vDataHora = xmlDoc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (vDataHora != string.Empty)
            {
                DateTime datacanc;
                // If the date text cannot be parsed, the current time is used and the note is
                // still marked Cancelado.
                nfse.DataCancelamento = DateTime.TryParse(vDataHora, out datacanc) ? datacanc : DateTime.Now;
                nfse.Situacao = NFS_e.Entidade.TipoSituacaoNFSe.Cancelado;
            }

            // Any Codigo element turns the reply into an error list, and Situacao becomes
            // Inconformidade even if a date was found above.
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                int vTotErros = xmlDoc.GetElementsByTagName("Codigo").Count;


                // Example: codes E79 then E10 give a final Situacao of Cancelado, because
                // Inconformidade is set only once, before the loop, and E79 changes it back.
                for (int i = 0; i < vTotErros; i++)
                {
                    string vErroCod = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // The message is paired with its code by position, so the reply needs one
                    // Mensagem per Codigo, in the same order.
                    string vErroMsg = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    string vErroCorrecao = "";
                    // Correcao is read from the same error entry as its Codigo, since only some
                    // errors may carry one.
                    XmlElement vErroNo = xmlDoc.GetElementsByTagName("Codigo")[i].ParentNode as XmlElement;
                    if (vErroNo != null && vErroNo.GetElementsByTagName("Correcao").Count > 0)
                        vErroCorrecao = vErroNo.GetElementsByTagName("Correcao")[0].InnerText;

                    //Nota pode ja ter sido cancelada por outro processo
                    if (vErroCod.Equals("E79"))
                    {
                        // The date is set to now only when the reply holds no cancellation date.
                        if (nfse.Situacao != NFS_e.Entidade.TipoSituacaoNFSe.Cancelado)
                        {
                            // At this point Situacao is Inconformidade unless an earlier E79 in
                            // the same reply has already set it to Cancelado.
                            nfse.Situacao = NFS_e.Entidade.TipoSituacaoNFSe.Cancelado;
                            if (vDataHora == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    // Lines are appended to any text already in SituacaoInfo, e.g. "Erro:E79 |
                    // Mensagem:... | Correção:", with an empty Correção when the entry has none.
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", vErroCod, vErroMsg, vErroCorrecao);
                }
            }
        }


        /// <summary>
        /// The request only identifies the NFSe (number, issuer document, municipality and
        /// municipal registration) and the cancellation code. It copies no amounts or items.
        /// </summary>
        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio cancelarNfseEnvio = new CancelarNfseEnvio();
            cancelarNfseEnvio.Pedido = new tcPedidoCancelamento();

            cancelarNfseEnvio.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();


            // The cast does not check the range: under unchecked arithmetic, codes outside
            // -128..127 wrap around.
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.CodigoCancelamento = (SByte)nfse.CodigoCancelamento;
            // NumeroNFSe "456" gives the Id "C456", which the signer uses as the reference for the
            // signed element.
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.Id = string.Format("C{0}", nfse.NumeroNFSe);
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.IdentificacaoNfse = new tcIdentificacaoNfse();
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.IdentificacaoNfse.CpfCnpj = new tcCpfCnpj();
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.IdentificacaoNfse.CpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.IdentificacaoNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;

            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.IdentificacaoNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento.IdentificacaoNfse.Numero = nfse.NumeroNFSe;

            return cancelarNfseEnvio;


        }
    }
}
