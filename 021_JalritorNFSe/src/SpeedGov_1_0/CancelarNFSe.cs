/*
 * Cancels an issued NFSe through the municipal web service and records the outcome on the CAD_NFSe
 * record. Cancelar_NFSe builds the request object with Gera_Cancelamento and serializes it to a
 * file in the cancellation folder. It reloads that file, replaces HTML characters, signs the
 * InfPedidoCancelamento element and sends it through Transmissao.Cancelar. ProcessaRetorno then
 * reads the reply and writes DataCancelamento, Situacao and SituacaoInfo on the same record the
 * caller passed in. The temporary file is deleted only after the reply has been processed.
 */
using System;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using System.Xml.Serialization;
using System.IO;
using System.Text;
using System.Security.Cryptography.X509Certificates;
using System.Collections.Generic;
using Jalritor.NFS_e.SpeedGov_1_0.Serializacao.cancelar_nfse_envio_v1;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Cryptography;
using Evvavex.Util;

namespace Jalritor.NFS_e.SpeedGov_1_0
{
    class CancelarNFSe : Cancelar
    {
        /// <summary>
        /// The service configuration goes to the base class; _servicoNfse, read when transmitting,
        /// is inherited from Cancelar.
        /// </summary>
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        { }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelamento = Gera_Cancelamento(nfse);

            // For example, note 123 of company 7 gives cancelamento_nfse_123_7.xml;
            // FileMode.Create overwrites any earlier file with that name.
            string arquivoGerado = String.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string pathCancelamento = path_Arquivos.NFSe_Cancelamento + @"\" + arquivoGerado;

            XmlSerializer mySerializer = new XmlSerializer(typeof(CancelarNfseEnvio));

            Stream fs = new FileStream(pathCancelamento, FileMode.Create);
            StreamWriter writer = new StreamWriter(fs, Encoding.UTF8);

            // The serializer writes straight to fs. Closing fs flushes the file so that doc.Load
            // can read it back.
            mySerializer.Serialize(fs, cancelamento);
            fs.Close();

            if (System.IO.File.Exists(pathCancelamento))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(pathCancelamento);

                // ChildNodes[1] assumes node 0 is the XML declaration and node 1 the root element.
                // The replacement runs before signing, so the signed content matches what is sent.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                List<string> tags = new List<string>() { "InfPedidoCancelamento" };
                // The Id attribute name passed to Assinar matches the Id set in Gera_Cancelamento,
                // for example "C456".
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                doc = assinar.Assinar(doc, tags, "Id");

                // The signed document is written back over the serialized file before sending. If
                // transmission or parsing throws, the delete below is never reached and the file
                // stays on disk.
                doc.Save(pathCancelamento);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.Cancelar(doc);

                ProcessaRetorno(retorno, nfse);

                File.Delete(pathCancelamento);
            }
        }

        /// <summary>
        /// The steps run in a fixed order. A DataHora or DataHoraCancelamento timestamp marks the
        /// note Cancelado. Any Codigo elements then switch it to Inconformidade, and an E79 code
        /// switches it back to Cancelado. Messages are appended to SituacaoInfo without clearing it
        /// first.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);


            string dataHora = string.Empty;

            if (doc.GetElementsByTagName("DataHora").Count > 0)
            {
                dataHora = doc.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (doc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataHora = doc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (dataHora != string.Empty)
            {
                DateTime dataCancel;
                // A timestamp that does not parse falls back to the local current time, but the
                // note is still marked Cancelado.
                nfse.DataCancelamento = DateTime.TryParse(dataHora, out dataCancel) ? dataCancel : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                // The count is taken once. The code expects a Mensagem at each Codigo index.
                // Correcao is optional, and a missing entry at index j leaves it empty.
                for (int i = doc.GetElementsByTagName("Codigo").Count, j = 0; j < i; j++)
                {
                    string codigo = doc.GetElementsByTagName("Codigo")[j].InnerText.Trim();
                    string mensagem = doc.GetElementsByTagName("Mensagem")[j].InnerText;
                    string correcao = "";

                    if (doc.GetElementsByTagName("Correcao").Count > j)
                        correcao = doc.GetElementsByTagName("Correcao")[j].InnerText;

                    if (codigo.Equals("E79"))
                    {
                        // The status was set to Inconformidade above, so this branch always runs
                        // on the first E79; it stamps the local time only when the reply had no
                        // timestamp.
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (dataHora == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // Entries after the first are separated by a newline. The first entry follows
                    // directly after whatever text SituacaoInfo already held.
                    if (j > 0) nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }
            }
        }

        /// <summary>
        /// Only the issuer identity and the NFSe number go into the request. Id is "C" plus
        /// NumeroNFSe, so NFSe 456 gives "C456".
        /// </summary>
        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio cancelamento = new CancelarNfseEnvio();

            cancelamento.Pedido = new tcPedidoCancelamento();
            cancelamento.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();

            tcInfPedidoCancelamento pedido = cancelamento.Pedido.InfPedidoCancelamento;
            pedido.CodigoCancelamento = nfse.CodigoCancelamento.ToString();
            pedido.Id = string.Format("C{0}", nfse.NumeroNFSe);
            tcIdentificacaoNfse identnfse = pedido.IdentificacaoNfse = new tcIdentificacaoNfse();

            identnfse.Cnpj = nfse.Emi_CPF_CNPJ;
            identnfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            identnfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            identnfse.Numero = nfse.NumeroNFSe;
            return cancelamento;
        }
    }
}
