/*
 * Builds a cancellation request for an issued NFS-e, writes it as XML into the cancellation
 * folder, signs its InfPedidoCancelamento element with the given certificate, sends it through
 * Transmissao and records the outcome on the CAD_NFSe. Cancelar_NFSe drives the flow:
 * Gera_Cancelamento fills the serializable request from the note, and ProcessaRetorno reads the
 * reply and sets Situacao, DataCancelamento and SituacaoInfo. The XML file on disk carries the
 * request from serialization to signing to sending, and is deleted only after the reply has been
 * processed.
 */
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.Abase_2_01
{
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe( SIS_ServicoNFSe servicoNFSe ) : base(servicoNFSe)
        {
        }
        internal override void Cancelar_NFSe( CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos )
        {
            Serializacao.servico_nfse.CancelarNfseEnvio cne = Gera_Cancelamento(nfse);

            // With NumeroNota 45 and CodEmpresas 2 the name is cancelamento_nfse_45_2.xml;
            // FileMode.Create below overwrites any earlier file of that name.
            string arquivo = string.Format("cancelamento_nfse_{0}_{1}.xml",
                nfse.NumeroNota, nfse.CodEmpresas);

            string caminhoXml = path_Arquivos.NFSe_Cancelamento + @"\" + arquivo;

            System.Xml.Serialization.XmlSerializer xml = new System.Xml.Serialization.XmlSerializer(typeof(Serializacao.servico_nfse.CancelarNfseEnvio));
            System.IO.Stream stream = new System.IO.FileStream(caminhoXml, System.IO.FileMode.Create);
            System.IO.StreamWriter xm = new System.IO.StreamWriter(stream, System.Text.Encoding.UTF8);
            xml.Serialize(stream, cne);
            stream.Close();

            // If the file was not written, nothing is signed or sent and the note is left
            // unchanged.
            if (System.IO.File.Exists(caminhoXml))
            {
                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.PreserveWhitespace = false;
                xmlDocument.Load(caminhoXml);
                // XmlSerializer writes an XML declaration as the first node, so index 1 is the
                // root element whose children get their characters replaced.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDocument.ChildNodes[1].ChildNodes);

                System.Collections.Generic.List<string> nome = new System.Collections.Generic.List<string>();
                nome.Add("InfPedidoCancelamento");

                AssinarNFSe assinarXml =
                    new AssinarNFSe(certificado,
                    UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);

                // The element name and the attribute name Id tell the signer what to sign; the Id
                // value is the "C" plus note number set in Gera_Cancelamento.
                xmlDocument = assinarXml.Assinar(xmlDocument, nome, "Id");
                // The signed document overwrites the unsigned file before sending; if sending or
                // reply processing throws, the file stays on disk.
                xmlDocument.Save(caminhoXml);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.Cancelar(xmlDocument);

                ProcessaRetorno(retorno, nfse);

                System.IO.File.Delete(caminhoXml);
            }
        }
        /// <summary>
        /// A date in the reply means the cancellation succeeded. Otherwise, each Codigo element is
        /// an error. A reply with neither leaves the note unchanged.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(xmlRetorno);

            string dataHoraCancelamento = string.Empty;

            // DataHora is checked before DataHoraCancelamento, so when both are present DataHora
            // wins.
            if (doc.GetElementsByTagName("DataHora").Count > 0)
            {
                dataHoraCancelamento = doc.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (doc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataHoraCancelamento = doc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }


            if (dataHoraCancelamento != string.Empty)
            {
                System.DateTime dataHora;
                // A date text that does not parse still marks the note cancelled, using the
                // current time instead.
                nfse.DataCancelamento = System.DateTime.TryParse(dataHoraCancelamento, out dataHora) ?
                    dataHora : System.DateTime.Now;

                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else
            {
                if (doc.GetElementsByTagName("Codigo")
                    .Count > 0)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                    int Count = doc.GetElementsByTagName("Codigo").Count;

                    for (int i = 0; i < Count; i++)
                    {
                        string codigo = doc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                        // Mensagem is read at the same index as Codigo, so the reply must hold one
                        // per error; fewer Mensagem nodes throws. Correcao is read from the same
                        // parent element as Codigo and stays empty when that error has none.
                        string msg = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                        string correcao = "";

                        System.Xml.XmlNode noCorrecao = doc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                        if (noCorrecao != null)
                            correcao = noCorrecao.InnerText;

                        // Error E79 also marks the note cancelled. The Situacao check makes only
                        // the first E79 set the date, since the first one leaves Situacao as
                        // Cancelado.
                        if (codigo.Equals("E79"))
                        {
                            if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                            {
                                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                                nfse.DataCancelamento = System.DateTime.Now;
                            }
                        }
                        // SituacaoInfo is appended to, not cleared first; for two errors the
                        // result is two "Erro:… | Mensagem:… | Correção:…" lines joined by a
                        // newline.
                        if (i > 0)
                            nfse.SituacaoInfo += System.Environment.NewLine;

                        nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, msg, correcao);
                    }
                }
            }
        }

        /// <summary>
        /// The request identifies the note by NumeroNFSe and the issuer's document, municipality
        /// code and municipal registration.
        /// </summary>
        private Serializacao.servico_nfse.CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            // CodigoCancelamento values outside the sbyte range make Convert.ToSByte throw.
            // Setting CodigoCancelamentoSpecified makes XmlSerializer emit that element.
            var requisicao = new Serializacao.servico_nfse.CancelarNfseEnvio()
            {
                Pedido = new Serializacao.servico_nfse.tcPedidoCancelamento()
                {
                    InfPedidoCancelamento = new Serializacao.servico_nfse.tcInfPedidoCancelamento()
                    {
                        CodigoCancelamento = System.Convert.ToSByte(nfse.CodigoCancelamento),
                        CodigoCancelamentoSpecified = true,
                        Id = string.Format("C{0}", nfse.NumeroNFSe),
                        IdentificacaoNfse = new Serializacao.servico_nfse.tcIdentificacaoNfse()
                        {
                            CpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj()
                            {
                                ItemElementName = (System.Linq.Enumerable.Count(nfse.Emi_CPF_CNPJ) > 11 ?
                                    Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf),
                                Item = nfse.Emi_CPF_CNPJ
                            },
                            CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE,
                            InscricaoMunicipal = nfse.Emi_Inscricao_Municipal,
                            Numero = nfse.NumeroNFSe
                        }
                    }
                }
            };

            return requisicao;
        }
    }
}
