/*
 * Cancels an issued service invoice. Gera_Cancelamento builds the request from the invoice record,
 * and the request is serialized to an XML file in the cancellation folder. The file is reloaded,
 * its text cleaned, the InfPedidoCancelamento element signed, and the result saved and sent
 * through Transmissao. ProcessaRetorno then writes the reply's outcome into the same CAD_NFSe
 * object's DataCancelamento, Situacao and SituacaoInfo, and the file is deleted last. Signing
 * comes after the text cleanup so that the signature covers the final content.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;
using System.Collections.Generic;

using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;
using Jalritor.NFS_e.Betha_2_02.Serializacao.servico_nfse;

namespace Jalritor.NFS_e.Betha_2_02
{
    class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelarNFSe = Gera_Cancelamento(nfse);

            string nomeArquivoCancelamento = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoArquivoCancelamento = path_Arquivos.NFSe_Cancelamento + "\\" + nomeArquivoCancelamento;
            XmlSerializer serializer = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream writer = new FileStream(caminhoArquivoCancelamento, FileMode.Create);
            StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);
            serializer.Serialize(writer, cancelarNFSe);
            writer.Close();

            if (File.Exists(caminhoArquivoCancelamento))
            {
                XmlDocument xmlDocAssinado = new XmlDocument();
                xmlDocAssinado.PreserveWhitespace = false;
                xmlDocAssinado.Load(caminhoArquivoCancelamento);
                // XmlSerializer writes an XML declaration first, so child node 1 is the request's
                // root element and only its subtree gets the character substitution.
                TextoHelper.SubstituiCaracteresHTML(xmlDocAssinado.ChildNodes[1].ChildNodes);
                xmlDocAssinado.InnerXml = xmlDocAssinado.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                List<string> tagsAssinatura = new List<string>() { "InfPedidoCancelamento" };

                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // The signature references the "Id" attribute on InfPedidoCancelamento, the value
                // built in Gera_Cancelamento (for example "C123").
                xmlDocAssinado = assinar.Assinar(xmlDocAssinado, tagsAssinatura, "Id");
                xmlDocAssinado.Save(caminhoArquivoCancelamento);

                Transmissao trans = new Transmissao(_servicoNfse, certificado);
                string retorno = trans.Cancelar(xmlDocAssinado);
                ProcessaRetorno(retorno, nfse);

                // The file is deleted only after the reply has been processed; if an exception is
                // thrown earlier, the signed file stays on disk.
                File.Delete(caminhoArquivoCancelamento);
            }
        }

        /// <summary>
        /// Applies the reply to the invoice. A date alone marks it Cancelado, and any Codigo
        /// element overrides that with Inconformidade unless the code is E79.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument XMLRetorno = new XmlDocument();
            XMLRetorno.LoadXml(xmlRetorno);

            string data = string.Empty;
            if (XMLRetorno.GetElementsByTagName("DataHora").Count > 0) { data = XMLRetorno.GetElementsByTagName("DataHora")[0].InnerText; }
            else if (XMLRetorno.GetElementsByTagName("DataHoraCancelamento").Count > 0) { data = XMLRetorno.GetElementsByTagName("DataHoraCancelamento")[0].InnerText; }
            if (data != string.Empty)
            {
                DateTime data_cancelamento;
                // A date present but unparseable still counts as cancelled and is stamped with the
                // current time.
                nfse.DataCancelamento = DateTime.TryParse(data, out data_cancelamento) ? data_cancelamento : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            if (XMLRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                // Because this runs right before the loop, the check for Cancelado below always
                // passes on the first E79. Later non-E79 codes do not undo it.
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                for (int i = XMLRetorno.GetElementsByTagName("Codigo").Count, ii = 0; ii < i; ii++)
                {
                    string cod = XMLRetorno.GetElementsByTagName("Codigo")[ii].InnerText.Trim();
                    // Mensagem is read at the same index as Codigo. Correcao is optional and
                    // defaults to empty when the reply has fewer Correcao elements than codes.
                    string mensagem = XMLRetorno.GetElementsByTagName("Mensagem")[ii].InnerText;
                    string correcao = "";
                    if (XMLRetorno.GetElementsByTagName("Correcao").Count > ii) correcao = XMLRetorno.GetElementsByTagName("Correcao")[ii].InnerText;

                    if (cod.Equals("E79"))
                    {
                        // E79 is treated as meaning the invoice is cancelled; the date is set to
                        // now only when the reply holds no cancellation date.
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (data == string.Empty) nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // The error lines are appended to whatever SituacaoInfo already held, one per
                    // code. Two codes give "Erro:A | Mensagem:… | Correção:…", a newline, then the
                    // second entry.
                    if (ii > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, mensagem, correcao);
                }
            }
        }

        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio componente = new CancelarNfseEnvio();
            componente.Pedido = new tcPedidoCancelamento();
            componente.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();
            tcInfPedidoCancelamento InfPedidoCanc = componente.Pedido.InfPedidoCancelamento;
            // Convert.ToSByte throws if the code is not numeric or falls outside −128..127.
            InfPedidoCanc.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            // Without the Specified flag set, XmlSerializer omits CodigoCancelamento from the
            // output.
            InfPedidoCanc.CodigoCancelamentoSpecified = true;
            InfPedidoCanc.Id = string.Format("C{0}", nfse.NumeroNFSe);
            tcIdentificacaoNfse infId = InfPedidoCanc.IdentificacaoNfse = new tcIdentificacaoNfse();
            // More than 11 characters selects Cnpj and anything shorter selects Cpf. A 14-digit
            // number becomes Cnpj and an 11-digit one becomes Cpf, so the value must hold digits
            // only, without punctuation.
            tcCpfCnpj cpfcnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            infId.CpfCnpj = cpfcnpj;
            infId.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            infId.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            infId.Numero = nfse.NumeroNFSe;
            return componente;
        }
    }
}
