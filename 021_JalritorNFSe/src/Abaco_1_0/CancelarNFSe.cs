/*
 * Cancels an issued service invoice with the Abaco 1.0 provider and records the outcome on the
 * invoice. Cancelar_NFSe builds the request with Gera_Cancelamento and serializes it to a file in
 * the cancellation folder. It then reloads the file, passes its nodes through
 * TextoHelper.SubstituiCaracteresHTML, signs it, saves it, transmits it and hands the reply to
 * ProcessaRetorno. ProcessaRetorno sets the invoice's status, cancellation date and message text.
 * The working file is deleted only after the reply is processed, so an exception before that
 * leaves it on disk.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Abaco_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Abaco_1_0
{
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancel = Gera_Cancelamento(nfse);
            // With NumeroNota 15 and CodEmpresas 3 the file is cancelamento_nfse_15_3.xml.
            // FileMode.Create below overwrites any earlier file of that name.
            string numeroNFSe = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string pathSalvaXML = path_Arquivos.NFSe_Cancelamento + "\\" + numeroNFSe;
            XmlSerializer cancelaSerializer = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream streamCancela = new FileStream(pathSalvaXML, FileMode.Create);
            StreamWriter rwfs = new StreamWriter(streamCancela,Encoding.UTF8);

            cancelaSerializer.Serialize(streamCancela, cancel);
            // The stream must be closed before the file is reloaded, or the load could see
            // incomplete content.
            streamCancela.Close();

            if (File.Exists(pathSalvaXML))
            {
                XmlDocument xmlAssinado = new XmlDocument();
                xmlAssinado.PreserveWhitespace = false;
                xmlAssinado.Load(pathSalvaXML);

                // Index 1 is the root element, because index 0 is the XML declaration that
                // XmlSerializer writes.
                TextoHelper.SubstituiCaracteresHTML(xmlAssinado.ChildNodes[1].ChildNodes);

                List<string> listaId = new List<string>() { "InfPedidoCancelamento" };
                AssinarNFSe assinarXML = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // The "id" attribute picked here is the one Gera_Cancelamento fills as "C" plus
                // the invoice number, so both must stay in step.
                xmlAssinado = assinarXML.Assinar(xmlAssinado, listaId, "id");

                // The signed document is written back so the file on disk matches what is
                // transmitted.
                xmlAssinado.Save(pathSalvaXML);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string requestJsonRetorno = transmissao.Cancelar(xmlAssinado);

                ProcessaRetorno(requestJsonRetorno, nfse);

                File.Delete(pathSalvaXML);
            }
        }

        /// <summary>
        /// DataHora takes precedence over DataHoraCancelamento, and an unparsable date becomes the
        /// current time. Any Codigo element then switches the status to Inconformidade unless one
        /// of the codes is E79. For example, a reply with DataHora and the single code E79 ends as
        /// Cancelado with the reply's date.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument nfseRetorno = new XmlDocument();
            nfseRetorno.LoadXml(xmlRetorno);

            string dataCancelamento = string.Empty;
            if (nfseRetorno.GetElementsByTagName("DataHora").Count > 0)
            {
                dataCancelamento = nfseRetorno.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (nfseRetorno.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataCancelamento = nfseRetorno.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }
            if (dataCancelamento != string.Empty)
            {
                DateTime data;
                nfse.DataCancelamento = (DateTime.TryParse(dataCancelamento, out data) ? data : DateTime.Now);
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            if (nfseRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                int count = nfseRetorno.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < count; i++)
                {
                    string codigo = nfseRetorno.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Reads Mensagem, and Correcao below, at the same index as Codigo, so it
                    // assumes the reply lists these in matching order. Correcao is read only when
                    // it has an entry at that index.
                    string mensagem = nfseRetorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    string correcao = "";
                    if (nfseRetorno.GetElementsByTagName("Correcao").Count > i)
                        correcao = nfseRetorno.GetElementsByTagName("Correcao")[i].InnerText;
                    // E79 still marks the invoice as cancelled; the date is set to now only when
                    // the reply holds no cancellation date.
                    if (codigo.Equals("E79"))
                    {
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (dataCancelamento == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // SituacaoInfo is appended to, not cleared, so earlier text on the invoice is
                    // kept. The newline only separates entries from the second on.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    // For code E79 with no Correcao at that index, this adds "Erro:E79 |
                    // Mensagem:<text> | Correção:" with an empty correction.
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }
            }
        }

        /// <summary>
        /// Builds the cancellation request from the emitter's CNPJ, IBGE municipality code and
        /// municipal registration, plus the invoice number. The cancellation code is fixed. For
        /// NumeroNFSe 123 the request id is "C123", which the signing step looks up.
        /// </summary>
        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio can = new CancelarNfseEnvio();
            can.Pedido = new tcPedidoCancelamento();
            can.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();

            tcInfPedidoCancelamento infCan = can.Pedido.InfPedidoCancelamento;
            infCan.CodigoCancelamento = "CE37";
            infCan.id = string.Format("C{0}", nfse.NumeroNFSe);

            tcIdentificacaoNfse idn = infCan.IdentificacaoNfse = new tcIdentificacaoNfse();
            idn.Cnpj = nfse.Emi_CPF_CNPJ;
            idn.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            idn.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            idn.Numero = nfse.NumeroNFSe;
            return can;
        }
    }
}
