/*
 * Cancels an issued NFSe and records the outcome on the same CAD_NFSe object instead of returning
 * it. Gera_Cancelamento builds the cancellation request, and Cancelar_NFSe serializes it to a
 * temporary file in the cancellation folder. That file is reloaded, normalized and sent through
 * Transmissao.Cancelar. ProcessaRetorno then reads the reply and sets Situacao, DataCancelamento
 * and SituacaoInfo. The temporary file is deleted only after the reply has been processed, so an
 * exception during sending or parsing leaves it on disk.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;

using Evvavex.Util;

using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.DataSmart_2_01
{
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.servico_nfse.CancelarNfseEnvio CancelarNfseEnv = Gera_Cancelamento(nfse);

            // The file name is keyed by note number and company code. For example, NumeroNota 123
            // and CodEmpresas 7 give cancelamento_nfse_123_7.xml. FileMode.Create overwrites any
            // file left from an earlier attempt.
            var arquivo = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var pathCancelarNFSe = path_Arquivos.NFSe_Cancelamento + "\\" + arquivo;

            var xsl = new XmlSerializer(typeof(Serializacao.servico_nfse.CancelarNfseEnvio));
            System.IO.Stream stream = new FileStream(pathCancelarNFSe, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, System.Text.Encoding.UTF8);
            xsl.Serialize(stream, CancelarNfseEnv);
            // Closing the stream flushes the serialized bytes, so the file is complete before it
            // is loaded again below.
            stream.Close();

            if (System.IO.File.Exists(pathCancelarNFSe))
            {
                XmlDocument docXml = new XmlDocument();
                docXml.PreserveWhitespace = false;
                docXml.Load(pathCancelarNFSe);

                // Index 1 is the root element, because XmlSerializer writes the XML declaration as
                // child 0. The helper is applied to the root's children.
                TextoHelper.SubstituiCaracteresHTML(docXml.ChildNodes[1].ChildNodes);

                // The normalized document is saved back so the file on disk matches what is
                // transmitted.
                docXml.Save(pathCancelarNFSe);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Transmissao wraps the request in a SOAP envelope and returns the unwrapped reply
                // as a string. Enveloping removes docXml's first child, so docXml is modified by
                // this call.
                var retornoXML = transmissao.Cancelar(docXml);

                ProcessaRetorno(retornoXML, nfse);
                System.IO.File.Delete(pathCancelarNFSe);
            }
        }

        /// <summary>
        /// The reply counts as a successful cancellation when it has a DataHora or
        /// DataHoraCancelamento element. Otherwise, every Codigo element is treated as an error
        /// entry. If the reply has neither, the record is left unchanged.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument docXml = new XmlDocument();
            docXml.LoadXml(xmlRetorno);

            string dataHoraCancelamento = string.Empty;

            if (docXml.GetElementsByTagName("DataHora").Count > 0)
            {
                dataHoraCancelamento = docXml.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (docXml.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataHoraCancelamento = docXml.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (dataHoraCancelamento != string.Empty)
            {
                DateTime data;

                // A date text that cannot be parsed falls back to the local current time, so the
                // record is still marked cancelled.
                nfse.DataCancelamento = DateTime.TryParse(dataHoraCancelamento, out data) ? data : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else
            {
                if (docXml.GetElementsByTagName("Codigo").Count > 0)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                    var quantidade = docXml.GetElementsByTagName("Codigo").Count;
                    for (int i = 0; i < quantidade; i++)
                    {
                        string codigo = docXml.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                        // Mensagem is read by the same index as Codigo, so the reply is expected
                        // to have one Mensagem per Codigo. Correcao may be missing, so its count
                        // is checked first.
                        string mensagem = docXml.GetElementsByTagName("Mensagem")[i].InnerText;
                        string correcao = "";
                        if (docXml.GetElementsByTagName("Correcao").Count > i)
                            correcao = docXml.GetElementsByTagName("Correcao")[i].InnerText;

                        // Code E79 still marks the note Cancelado with the current time, and its
                        // message is appended like any other. If E79 appears twice, the first
                        // timestamp is kept.
                        if (codigo.Equals("E79"))
                        {
                            if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                            {
                                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                                nfse.DataCancelamento = DateTime.Now;
                            }
                        }

                        // Entries are separated by newlines and appended to the existing
                        // SituacaoInfo, which is not cleared. Two codes give two lines of the form
                        // "Erro:… | Mensagem:… | Correção:…".
                        if (i > 0)
                            nfse.SituacaoInfo += System.Environment.NewLine;

                        nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                    }
                }
            }
        }

        private Serializacao.servico_nfse.CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.CancelarNfseEnvio CancelarNfseEnv = new Serializacao.servico_nfse.CancelarNfseEnvio();
            CancelarNfseEnv.Pedido = new Serializacao.servico_nfse.tcPedidoCancelamento();
            CancelarNfseEnv.Pedido.InfPedidoCancelamento = new Serializacao.servico_nfse.tcInfPedidoCancelamento();
            Serializacao.servico_nfse.tcInfPedidoCancelamento infpedidocancelamento = CancelarNfseEnv.Pedido.InfPedidoCancelamento;
            // The cancellation code must fit in the sbyte range -128..127, or Convert.ToSByte
            // throws.
            infpedidocancelamento.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            infpedidocancelamento.CodigoCancelamentoSpecified = true;
            // The Id is "C" followed by the NFSe number. For example, NumeroNFSe "45" gives "C45".
            infpedidocancelamento.Id = string.Format("C{0}", nfse.NumeroNFSe);

            var cnpj = nfse.Emi_CPF_CNPJ;
            if (nfse.tipopAmbiente == 2)
                cnpj = "04215111000176"; //CNPJ de Homologação

            // The element is chosen by character count. A 14-character value becomes Cnpj, and an
            // 11-character value becomes Cpf. Punctuation is counted too.
            var cpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = cnpj.Count() > 11 ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = cnpj
            };

            Serializacao.servico_nfse.tcIdentificacaoNfse IdentificacaoNfse = infpedidocancelamento.IdentificacaoNfse = new Serializacao.servico_nfse.tcIdentificacaoNfse();
            IdentificacaoNfse.CpfCnpj = cpfCnpj;
            IdentificacaoNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            IdentificacaoNfse.Numero = nfse.NumeroNFSe;
            IdentificacaoNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            if (nfse.tipopAmbiente == 2)
                IdentificacaoNfse.InscricaoMunicipal = "4/4040"; //Inscrição de Homologação

            return CancelarNfseEnv;
        }
    }
}
