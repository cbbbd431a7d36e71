/*
 * Builds a cancellation request for one invoice and writes it to a file in the cancellation
 * folder. It then reloads that file, signs the InfPedidoCancelamento element, sends it and records
 * the reply on the CAD_NFSe. Cancelar_NFSe drives the sequence: Gera_Cancelamento fills the
 * request from the invoice, and ProcessaRetorno reads the returned XML. The file on disk passes
 * the request from serialisation to signing, and it is deleted after the reply has been processed.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Pronim_2_03
{
    /// <summary>
    /// Cancels an issued invoice at the Pronim 2.03 service, as the other ABRASF 2 providers do:
    /// builds the request, signs it, sends it through Transmissao.Cancelar and records the outcome
    /// on the given CAD_NFSe.
    /// </summary>
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {

        }

        /// <summary>
        /// The file name combines NumeroNota and CodEmpresas; note 123 of company 7 gives
        /// cancelamento_nfse_123_7.xml. FileMode.Create overwrites a file left under the same name.
        /// </summary>
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cnf = Gera_Cancelamento(nfse);
            string nomeArquivo = String.Format("cancelamento_nfse_{0}_{1}.xml",
                                            nfse.NumeroNota,
                                            nfse.CodEmpresas);

            string caminho = path_Arquivos.NFSe_Cancelamento + "\\" + nomeArquivo;

            // The serializer writes directly to the FileStream, and closing that stream flushes
            // the bytes before Load reads them back.
            System.Xml.Serialization.XmlSerializer ser = new System.Xml.Serialization.XmlSerializer(typeof(CancelarNfseEnvio));
            Stream escreverNoArquivo = new FileStream(caminho, System.IO.FileMode.Create);
            StreamWriter sw = new StreamWriter(escreverNoArquivo, Encoding.UTF8);
            ser.Serialize(escreverNoArquivo, cnf);
            escreverNoArquivo.Close();

            // If the file is not there, nothing is sent and the invoice is left as it was.
            if (System.IO.File.Exists(caminho))
            {
                XmlDocument docXML = new XmlDocument();
                docXML.PreserveWhitespace = false;
                docXML.Load(caminho);

                // Index 1 is the root element because the serializer writes an XML declaration at
                // index 0. Its children have their characters replaced before signing, so the
                // signature covers the replaced text.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

                // Assinatura
                // Passa o id da TAG que será assinada
                var listaTagAssinatura = new System.Collections.Generic.List<string>
                {
                    "InfPedidoCancelamento"
                };
                var assinar = new AssinarNFSe(certificado,
                    UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);

                // The "Id" argument names the attribute that identifies the element to sign. Its
                // value comes from Gera_Cancelamento: "C" followed by NumeroNFSe.
                docXML = assinar.Assinar(docXML, listaTagAssinatura, "Id");
                // The signed document is saved over the unsigned file, and this same in-memory
                // document is what gets sent.
                docXML.Save(caminho);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                var retornoXMLTransmissao = transmissao.Cancelar(docXML);
                // ProcessaRetorno changes nfse in place, and the request file is deleted only
                // after it returns.
                ProcessaRetorno(retornoXMLTransmissao, nfse);
                System.IO.File.Delete(caminho);
            }
        }

        /// <summary>
        /// A DataHora element is checked first, then DataHoraCancelamento. Any non-empty date marks
        /// the invoice Cancelado, and a date that does not parse becomes the current time. With no
        /// date and no Codigo, nfse is left unchanged.
        /// </summary>
        void ProcessaRetorno(String xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var XMLRetorno = new XmlDocument();
            XMLRetorno.LoadXml(xmlRetorno);

            string dataHora = string.Empty;
            if (XMLRetorno.GetElementsByTagName("DataHora").Count > 0)
            {
                dataHora = XMLRetorno.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (XMLRetorno.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataHora = XMLRetorno.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (dataHora != string.Empty)
            {
                nfse.DataCancelamento = DateTime.TryParse(dataHora, out DateTime dt) ? dt : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else
            {
            // Each Codigo is paired with the Mensagem at the same index, so a Mensagem must exist
            // for every Codigo. Lines are appended to the existing SituacaoInfo and joined by new
            // lines; two errors give two lines.
            if (XMLRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                var ld_total = XMLRetorno.GetElementsByTagName("Codigo").Count;
                for (int ld_loop = 0; ld_loop < ld_total; ld_loop++)
                {

                    var codigoErro = XMLRetorno.GetElementsByTagName("Codigo")[ld_loop].InnerText.Trim();
                    var mensagemErro = XMLRetorno.GetElementsByTagName("Mensagem")[ld_loop].InnerText;
                    var correcao = "";
                    if (XMLRetorno.GetElementsByTagName("Correcao").Count > ld_loop)
                        correcao = XMLRetorno.GetElementsByTagName("Correcao")[ld_loop].InnerText;

                    // E79 sets the status back from Inconformidade to Cancelado with the current
                    // time. The error line is still appended.
                    if (codigoErro.Equals("E79"))
                    {// Já cancelada.
                        if (!(nfse.Situacao == TipoSituacaoNFSe.Cancelado))
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            nfse.DataCancelamento = System.DateTime.Now;
                        }
                    }

                    if (ld_loop > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErro, mensagemErro, correcao);
                }
            }
            }
        }
        /// <summary>
        /// Convert.ToSByte throws on codes outside -128..127. The Specified flag makes the
        /// serializer write CodigoCancelamento. The Id becomes "C" plus the NFSe number, so number
        /// 456 gives "C456".
        /// </summary>
        CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio objCancelamento = new CancelarNfseEnvio();
            objCancelamento.Pedido = new tcPedidoCancelamento();
            objCancelamento.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();
            tcInfPedidoCancelamento infoTs = objCancelamento.Pedido.InfPedidoCancelamento;

            infoTs.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            infoTs.CodigoCancelamentoSpecified = true;
            infoTs.Id = string.Format("C{0}", nfse.NumeroNFSe);

            var identifi = infoTs.IdentificacaoNfse = new tcIdentificacaoNfse();
            
            // Count() counts characters: 11 characters choose Cpf and 14 choose Cnpj.
            var docID = new tcCpfCnpj
            {
                ItemElementName = ((nfse.Emi_CPF_CNPJ).Count() <= 11) ? ItemChoiceType.Cpf : ItemChoiceType.Cnpj,
                Item = nfse.Emi_CPF_CNPJ
            };
            identifi.CpfCnpj = docID;
            identifi.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            identifi.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            identifi.Numero = nfse.NumeroNFSe;
            return objCancelamento;

        }
    }
}
