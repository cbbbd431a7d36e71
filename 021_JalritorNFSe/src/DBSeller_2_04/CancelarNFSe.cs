/*
 * Cancels an issued service invoice (NFSe) by building a cancellation request from the invoice
 * entity and serializing it to an XML file in the cancellation folder. The file is reloaded,
 * stripped of the XML declaration and the xsd/xsi namespace declarations, signed on the
 * InfPedidoCancelamento element, saved again and transmitted. The response then updates the same
 * CAD_NFSe instance in place: its status, its cancellation date and its error text. The temporary
 * file is deleted at the end.
 */
namespace Jalritor.NFS_e.DBSeller_2_04 {

    using System;
    using System.IO;
    using System.Text;
    using System.Xml;
    using System.Xml.Serialization;
    using System.Collections.Generic;
    using System.Security.Cryptography.X509Certificates;

    using Jalritor.NFS_e.UtilNfse;
    using static Jalritor.NFS_e.UtilNfse.XMLHelper;
    using servico_nfse = Serializacao.servico_nfse;
    using Jalritor.NFS_e.Entidade;

    class CancelarNFSe : Cancelar {

        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        ///<see cref="Cancelar.Cancelar_NFSe(CAD_NFSe, X509Certificate2, Path_Arquivos)"/>
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {

            //Gera o arquivo XML da solicitacao de cancelamento
            servico_nfse::CancelarNfseEnvio solCanc = Gera_Cancelamento(nfse);

            //Gera nome do XML da solicitacao de cancelamento
            string nomeXMLsolCanc = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The file name pairs the note number with the company code, e.g. NumeroNota 15 and
            // CodEmpresas 3 give "cancelamento_nfse_15_3.xml". Repeating a cancellation for the
            // same pair reuses the same path.
            string caminhoXMLsolCanc = path_Arquivos.NFSe_Cancelamento + "\\" + nomeXMLsolCanc;

            //Grava o XML na pasta correspondente
            XmlSerializer serializer = new XmlSerializer(typeof(servico_nfse::CancelarNfseEnvio));
            // FileMode.Create truncates any earlier file at this path, so a retried cancellation
            // starts from a fresh request.
            Stream writer = new FileStream(caminhoXMLsolCanc, FileMode.Create);
            StreamWriter strWriter = new StreamWriter(writer, Encoding.UTF8);
            serializer.Serialize(writer, solCanc);
            writer.Close();

            //Verifica se foi gerado corretamente
            if (File.Exists(caminhoXMLsolCanc)) {

                //Le o arquivo
                XmlDocument docXML = new XmlDocument();
                // Whitespace is kept as serialized so that the content that gets signed is the
                // same text that is saved and sent.
                docXML.PreserveWhitespace = true;
                docXML.Load(caminhoXMLsolCanc);

                
                //Remove as informações de namespaces
                docXML.InnerXml = docXML.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                docXML.InnerXml = docXML.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                docXML.InnerXml = docXML.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // Assumes the loaded document has at least two top-level nodes, and applies the
                // character substitution to the children of the node at index 1.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

                //Assina o arquivo
                var tags = new List<string>() { "InfPedidoCancelamento" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);

                // The signer looks for InfPedidoCancelamento elements and references them through
                // their Id attribute, which Gera_Cancelamento fills in as "C" plus the NFSe
                // number.
                docXML = assinar.Assinar(docXML, tags, "Id");

                //Salva o arquivo assinado                
                docXML.Save(caminhoXMLsolCanc);

                //Solicita o cancelamento e manda processar o retorno
                Transmissao trans = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = trans.Cancelar(docXML);
                // ProcessaRetorno changes nfse directly, so the caller sees the new status after
                // this method returns.
                ProcessaRetorno(xmlRetorno, nfse);
                
                // Only reached after the response has been processed, so the signed request stays
                // on disk until then.
                File.Delete(caminhoXMLsolCanc);
                
            }
        }

        /// <summary>
        /// Processa o retorno da solicitação de cancelamento.
        /// </summary>
        /// <param name="xmlRetorno">Xml contendo o retorno do Prestador.</param>
        /// <param name="nfse">Entidade NFSe a ser atualizada com as informações do retorno.</param>
        void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse) {

            // Special characters are cleaned first because LoadXml throws on malformed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(xmlRetorno);

            string dataHoraCanc = string.Empty;
            // GetElementsByTagName matches the qualified name, so only elements written with the
            // "ii" prefix are found. DataHora takes priority over DataHoraCancelamento.
            if (docXML.GetElementsByTagName("ii:DataHora").Count > 0) {
                dataHoraCanc = docXML.GetElementsByTagName("ii:DataHora")[0].InnerText;
            } else if (docXML.GetElementsByTagName("ii:DataHoraCancelamento").Count > 0) {
                dataHoraCanc = docXML.GetElementsByTagName("ii:DataHoraCancelamento")[0].InnerText;
            }

            if (dataHoraCanc != string.Empty) {
                DateTime dtHrCanc;
                // A date that cannot be parsed still marks the note as cancelled, using the
                // current time.
                nfse.DataCancelamento = (DateTime.TryParse(dataHoraCanc, out dtHrCanc)) ? dtHrCanc : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            // This check runs after the date check, so any error code overrides a Cancelado status
            // set above with Inconformidade.
            if (docXML.GetElementsByTagName("ii:Codigo").Count > 0) {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                int qtdInconformidades = docXML.GetElementsByTagName("ii:Codigo").Count;
                for (int i = 0; i < qtdInconformidades; i++) {
                    string codigo = docXML.GetElementsByTagName("ii:Codigo")[i].InnerText.Trim();
                    // Mensagem is read at the same index as Codigo, so each error code is expected
                    // to have a matching message.
                    string mensagem = docXML.GetElementsByTagName("ii:Mensagem")[i].InnerText;
                    string correcao = "";
                    // When a Correcao exists at index i, it is also read by that index.
                    if (docXML.GetElementsByTagName("ii:Correcao").Count > i)
                        correcao = docXML.GetElementsByTagName("ii:Correcao")[i].InnerText;

                    // Code E79 is treated as the note already being cancelled. The status becomes
                    // Cancelado, with the current time when the response holds no date.
                    if (codigo.Equals("E79")) {
                        // Needed because the check above has already set Inconformidade. The date
                        // is only filled in when the response carried none.
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado) {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (dataHoraCanc == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // SituacaoInfo is appended to, never reset. For example, two errors E1 and E79
                    // add two lines, each shaped like "Erro:E1 | Mensagem:... | Correção:".
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }
            }
        }

        /// <summary>
        /// Builds the request object tree. Each nested object is created here before its fields are
        /// set.
        /// </summary>
        private servico_nfse::CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse) {
            var cancelamento = new servico_nfse::CancelarNfseEnvio();
            cancelamento.Pedido = new servico_nfse::tcPedidoCancelamento();
            cancelamento.Pedido.InfPedidoCancelamento = new servico_nfse::tcInfPedidoCancelamento();

            servico_nfse::tcInfPedidoCancelamento inf = cancelamento.Pedido.InfPedidoCancelamento;
            inf.CodigoCancelamento = (sbyte)nfse.CodigoCancelamento;
            // For example, NumeroNFSe "123" gives Id "C123". The signing step depends on this
            // attribute.
            inf.Id = string.Format("C{0}", nfse.NumeroNFSe);

            servico_nfse::tcIdentificacaoNfse idnfse = inf.IdentificacaoNfse = new servico_nfse::tcIdentificacaoNfse();
            idnfse.CpfCnpj = new servico_nfse::tcCpfCnpj();
            idnfse.CpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            idnfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            idnfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            idnfse.Numero = nfse.NumeroNFSe;

            return cancelamento;
        }

        /// <summary>
        /// Faz a validação do XML com os schemas disponibilizados pelo prestador.
        /// </summary>
        /// <param name="docXML">XML a ser validado.</param>
        void ValidarXML(XmlDocument docXML) {
            var schemas = new List<SchemaXSD>();

            schemas.Add(
                new SchemaXSD() {
                    NameSpace = "http://www.abrasf.org.br/nfse.xsd",
                    Xsd = Jalritor.NFS_e.DBSeller_2_04.Schemas.Rec_XSD.nfse_v2_04
                }
            );

            schemas.Add(
                new SchemaXSD() {
                    NameSpace = "",
                    Xsd = Jalritor.NFS_e.DBSeller_2_04.Schemas.Rec_XSD.xmldsig_core_schema20020212
                }
            );

            XMLHelper.ValidarXML(docXML, schemas);
        }

    }

}
