/*
 * Cancels an NFS-e through the Safeweb 2.0 service. Cancelar_NFSe builds the request object in
 * Gera_Cancelamento, serializes it to a file, reloads it, signs the InfPedidoCancelamento element,
 * saves it and hands the signed document to Transmissao. ProcessaRetorno then reads the reply and
 * writes the outcome back onto the same CAD_NFSe through DataCancelamento, Situacao and
 * SituacaoInfo. The caller gets no return value and learns the result only from those fields.
 */
using System.Text;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Safeweb_2_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.Safeweb_2_0.Serializacao.servico_nfse;
using Evvavex.Util;


namespace Jalritor.NFS_e.Safeweb_2_0
{
    /// <summary>
    /// Implements the cancellation step of the Cancelar base class; _servicoNfse, used for
    /// transmission, comes from that base class.
    /// </summary>
    internal class CancelarNFSe : Cancelar
    {
        #region Construtores

        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }
        #endregion

        #region Overrides dos métodos declarados na classe abstrata com a implementacao da tecnologia
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelar = Gera_Cancelamento(nfse);
            // The file name combines NumeroNota and CodEmpresas, so a second cancellation of the
            // same note for the same company overwrites the earlier file.
            var nomeArquivo = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var caminhoArquivo = path_Arquivos.NFSe_Cancelamento + "\\" + nomeArquivo;

            XmlSerializer s = new XmlSerializer(typeof(CancelarNfseEnvio));

            Stream sx = new FileStream(caminhoArquivo, System.IO.FileMode.Create);

            StreamWriter writer = new StreamWriter(sx, System.Text.Encoding.UTF8);
            // The serializer writes straight to the FileStream, and Close flushes it, so the file
            // must be complete before it is loaded again below.
            s.Serialize(sx, cancelar);

            sx.Close();

            if (File.Exists(caminhoArquivo))
            {
                var xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminhoArquivo);

                // XmlSerializer writes an XML declaration as ChildNodes[0], so index 1 is the root
                // element whose children are cleaned.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);


                var assinarNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                var _tags = new List<string>()
                        {
                            "InfPedidoCancelamento"
                        };

                // Signing looks up the element through its Id attribute, which Gera_Cancelamento
                // sets to "C" plus the NFS-e number.
                xmlDoc = assinarNfse.Assinar(xmlDoc, _tags, "Id");
                xmlDoc.Save(caminhoArquivo);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = transmissao.Cancelar(xmlDoc, nfse);

                ProcessaRetorno(xmlRetorno, nfse);
                // The file is deleted only after the reply has been processed, so an exception
                // from transmission or parsing leaves it on disk.
                File.Delete(caminhoArquivo);
            }
        }


        /// <summary>
        /// Processa o retorno do cancelamento
        /// </summary>
        /// <param name="xmlRetorno"></param>
        /// <param name="nfse"></param>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(xmlRetorno);

            string datahora = string.Empty;
            // DataHora takes precedence; DataHoraCancelamento is read only when no DataHora
            // element exists.
            if (xDoc.GetElementsByTagName("DataHora").Count > 0)
            {
                datahora = xDoc.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (xDoc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                datahora = xDoc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (datahora != string.Empty)
            {
                DateTime data;
                // An unparsable date still counts as a cancellation and falls back to the current
                // time.
                nfse.DataCancelamento = DateTime.TryParse(datahora, out data) ? data : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            if (xDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                // Processa lista de erros
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                // Any Codigo element overrides a Cancelado status set above, so a reply with both
                // a date and errors ends as Inconformidade unless one of the codes is E79.
                int TotalCodigoErro = xDoc.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < TotalCodigoErro; i++)
                {
                    var erroCodigo = xDoc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Mensagem is read at the same index as Codigo, so the reply needs at least as
                    // many Mensagem elements as Codigo elements.
                    var erroMensagem = xDoc.GetElementsByTagName("Mensagem")[i].InnerText;

                    var erroCorrecao = "";
                    // The count check confirms a Correcao exists at this index; a reply with
                    // fewer Correcao elements than Codigo elements leaves the correction empty
                    // at the higher indexes.
                    if (xDoc.GetElementsByTagName("Correcao").Count > i)
                        erroCorrecao = xDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    // E79 is the one code handled as a cancellation; it puts the status back to
                    // Cancelado, and takes the current time only when the reply gave no date.
                    if (erroCodigo.Equals("E79"))
                    {
                        // After the first E79 the status is already Cancelado, so any later E79
                        // leaves the date alone.
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (datahora == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // The text is appended to whatever SituacaoInfo already held; the line break
                    // goes only between entries from this reply, for example "Erro:E79 |
                    // Mensagem:... | Correção:".
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erroCodigo, erroMensagem, erroCorrecao);
                }
            }
        }


        /// <summary>
        /// A partir de um nfse gera objeto para envio no cancelamento
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            var cancelar = new CancelarNfseEnvio();
            cancelar.Pedido = new tcPedidoCancelamento();
            cancelar.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();

            var inf = cancelar.Pedido.InfPedidoCancelamento;

            // A code outside -128 to 127 makes Convert.ToSByte throw before anything is written.
            inf.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            // XmlSerializer emits an optional value element only when its Specified flag is true.
            inf.CodigoCancelamentoSpecified = true;
            inf.Id = string.Format("C{0}", nfse.NumeroNFSe);
            inf.IdentificacaoNfse = new tcIdentificacaoNfse();

            var identNfse = inf.IdentificacaoNfse;

            // The length counts every character, so the value must be digits only: 14 digits gives
            // Cnpj and 11 gives Cpf.
            identNfse.CpfCnpj = new tcCpfCnpj()
            {
                ItemElementName = (nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf),
                Item = nfse.Emi_CPF_CNPJ
            };
            identNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            identNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            identNfse.Numero = nfse.NumeroNFSe;

            return cancelar;
        }
        #endregion

    }
}
