/*
 * Builds a BHISS cancellation request for an NFS-e, writes it to a file, signs it, sends it and
 * records the outcome on the invoice. Cancelar_NFSe drives the flow. Gera_Cancelamento fills the
 * serializable request, which is saved under the cancellation folder, then reloaded, cleaned of
 * HTML characters, signed, saved again and sent through Transmissao. ProcessaRetorno sets
 * Situacao, DataCancelamento and SituacaoInfo on the CAD_NFSe passed in. The file is deleted only
 * after the reply is processed, so an exception during sending or parsing leaves it on disk.
 */
using Evvavex.Util;
using Jalritor.NFS_e.BHISS_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.BHISS_1_0
{
    class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelarNfse = new CancelarNfseEnvio();
            // The object made on the previous line is replaced, so the whole request comes from
            // Gera_Cancelamento.
            cancelarNfse = Gera_Cancelamento(nfse);

            // Note 15 of company 3 gives cancelamento_nfse_15_3.xml, and FileMode.Create
            // overwrites any earlier file with that name.
            string nomeArquivoNfseCancelamento = string.Format(@"cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoArquivo = path_Arquivos.NFSe_Cancelamento + @"\" + nomeArquivoNfseCancelamento;
            var XmlNfse = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream fsCN = new FileStream(caminhoArquivo, FileMode.Create);
            StreamWriter swCN = new StreamWriter(fsCN, Encoding.UTF8);
            XmlNfse.Serialize(fsCN, cancelarNfse);
            // The stream must be closed before XmlDocument.Load reads the same file.
            fsCN.Close();

            if (File.Exists(caminhoArquivo))
            {
                XmlDocument xml = new XmlDocument();
                xml.PreserveWhitespace = false;
                xml.Load(caminhoArquivo);
                // ChildNodes[1] assumes the first child is the XML declaration, so the cleanup
                // walks the children of the root element.
                TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);

                List<string> listaIDs = new List<string>() { "InfPedidoCancelamento" };

                AssinarNFSe Assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);

                // The signed document returned by Assinar replaces xml, and that signed form is
                // what gets saved and transmitted.
                xml = Assinar.Assinar(xml, listaIDs, "Id");

                xml.Save(caminhoArquivo);

                Transmissao Transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = Transmissao.Cancelar(xml);

                ProcessaRetorno(xmlRetorno, nfse);

                File.Delete(caminhoArquivo);
            }
        }

        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            // The reply is cleaned first because LoadXml throws on malformed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRetornoServico = new XmlDocument();
            xmlRetornoServico.LoadXml(xmlRetorno);

            string stgDataHoraCancelamento = String.Empty;
            // When both tags are present, DataHora wins over DataHoraCancelamento, and only the
            // first element of each is read.
            if (xmlRetornoServico.GetElementsByTagName("DataHora").Count > 0)
            {
                stgDataHoraCancelamento = xmlRetornoServico.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (xmlRetornoServico.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                stgDataHoraCancelamento = xmlRetornoServico.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (stgDataHoraCancelamento != String.Empty)
            {
                DateTime dtCancelamento;
                // If the date cannot be parsed, the current time is used and the status is still
                // Cancelado.
                nfse.DataCancelamento = DateTime.TryParse(stgDataHoraCancelamento, out dtCancelamento) ? dtCancelamento : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            // Any Codigo element turns the status to Inconformidade, even after a date was found.
            // Only E79 in the loop below restores Cancelado.
            if (xmlRetornoServico.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                int countRetorno = xmlRetornoServico.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < countRetorno; i++)
                {
                    string Codigo = xmlRetornoServico.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Mensagem is taken at the same index as Codigo, which pairs the i-th message
                    // with the i-th code.
                    string Mensagem = xmlRetornoServico.GetElementsByTagName("Mensagem")[i].InnerText;
                    string Correcao = "";
                    // Correcao is optional. It stays empty when there are fewer Correcao elements
                    // than codes.
                    if (xmlRetornoServico.GetElementsByTagName("Correcao").Count > i)
                        Correcao = xmlRetornoServico.GetElementsByTagName("Correcao")[i].InnerText;

                    // E79 marks the invoice cancelled even though the reply is an error list. The
                    // date is set to now only when the reply holds no cancellation date.
                    if (Codigo.Equals("E79"))
                    {
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            // Example: a reply holding DataHora and code E79 keeps its parsed
                            // date, while an E79 reply with no date is stamped with the current
                            // time.
                            if (stgDataHoraCancelamento == String.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // Each entry is appended to the existing SituacaoInfo, so any earlier text
                    // stays in front of the first entry.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo, Mensagem, Correcao);
                }
            }
        }

        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio cancelarNfse = new CancelarNfseEnvio();
            cancelarNfse.Pedido = new tcPedidoCancelamento();
            cancelarNfse.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();
            tcInfPedidoCancelamento tcInfPedido = cancelarNfse.Pedido.InfPedidoCancelamento;

            tcInfPedido.CodigoCancelamento = nfse.CodigoCancelamento.ToString();
            // For NFS-e number 202 the Id is C202. Id is the attribute name passed to Assinar when
            // signing this element.
            tcInfPedido.Id = string.Format("C{0}", nfse.NumeroNFSe);

            tcIdentificacaoNfse tcIdentificacaoNfse = tcInfPedido.IdentificacaoNfse = new tcIdentificacaoNfse();
            tcIdentificacaoNfse.Cnpj = nfse.Emi_CPF_CNPJ;
            tcIdentificacaoNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            tcIdentificacaoNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            tcIdentificacaoNfse.Numero = nfse.NumeroNFSe;

            return cancelarNfse;
        }
    }
}
