/*
 * Builds a cancellation request for an issued service invoice, writes it to a file, signs it,
 * sends it and records the outcome on the invoice record. Cancelar_NFSe drives the steps:
 * Gera_Cancelamento fills the request object, which is serialized into the cancellation folder and
 * reloaded as an XmlDocument. The reloaded document has characters replaced, is signed and saved
 * back, then goes to Transmissao.Cancelar. ProcessaRetorno then changes the same CAD_NFSe in
 * place, setting Situacao, DataCancelamento and SituacaoInfo. The file is deleted only once all of
 * this returns without an exception.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.TcheInfo_2_04.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.TcheInfo_2_04
{
    class CancelarNFSe : Cancelar
    {
        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Gerar o XML de Envio
            //Gerar o XML de Lote
            CancelarNfseEnvio cancelarNfseEnvio = Gera_Cancelamento(nfse);
            // The name depends only on NumeroNota and CodEmpresas, so a repeated cancellation for
            // the same note and company reuses the same path, and FileMode.Create overwrites it.
            string NomeArquivo = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string complemento = path_Arquivos.NFSe_Cancelamento + "\\" + NomeArquivo;
            XmlSerializer s = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream x = new FileStream(complemento, FileMode.Create);
            StreamWriter streamWriter = new StreamWriter(x, System.Text.Encoding.UTF8);
            s.Serialize(x, cancelarNfseEnvio);
            // Closing the stream here releases the file, so the XmlDocument.Load below can open
            // it.
            x.Close();
            #endregion Gerar o XML de Envio


            // When the file is missing, nothing is signed or sent and the nfse is left unchanged.
            if (File.Exists(complemento))
            {
                #region Mudar caractetes

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(complemento);
                
                // Passes the child nodes of the document's first node to the helper, which edits
                // them in place before signing.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[0].ChildNodes);

                #endregion Mudar caractetes

                #region Assinar
                // Only this element is signed; its Id attribute is the "C"-prefixed value set in
                // Gera_Cancelamento.
                List<string> tags = new List<string>()
                {
                    "InfPedidoCancelamento"
                };

                AssinarNFSe assinarNfse = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);

                xmlDoc = assinarNfse.Assinar(xmlDoc, tags, "");
                // The signed version overwrites the file, so until the delete below the file on
                // disk matches what is transmitted.
                xmlDoc.Save(complemento);
                #endregion Assinar

                #region Transmitir
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.Cancelar(xmlDoc, nfse);
                #endregion Transmitir

                #region Processar Retorno
                ProcessaRetorno(xmlRetorno, nfse);
                #endregion Processar Retorno

                // Any exception in signing, sending or reading the reply skips this line and
                // leaves the file in place.
                File.Delete(complemento);
            }
        }

        /// <summary>
        /// DataHora is preferred over DataHoraCancelamento, and only the first match counts. Trace:
        /// a reply with a date and error code E79 sets Cancelado, then Inconformidade, then
        /// Cancelado again and keeps the parsed date. A reply with only E79 ends as Cancelado with
        /// the current time.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            string DataCancelamento = string.Empty;

            if (doc.GetElementsByTagName("DataHora").Count > 0)
            {
                DataCancelamento = doc.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (doc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                DataCancelamento = doc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }


            if (DataCancelamento != string.Empty)
            {
                DateTime dtCancelamento;
                // A date that does not parse still marks the note cancelled, using the current
                // time.
                nfse.DataCancelamento = DateTime.TryParse(DataCancelamento, out dtCancelamento) ? dtCancelamento : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            // Any Codigo element overrides a Cancelado set above, except where E79 restores it in
            // the loop.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                int QtdMsg = doc.GetElementsByTagName("Codigo").Count;
                for (int nMsg = 0; nMsg < QtdMsg; nMsg++)
                {

                    // Codigo and Mensagem are paired by position in document order.
                    string codigo = doc.GetElementsByTagName("Codigo")[nMsg].InnerText;
                    string mensagem = doc.GetElementsByTagName("Mensagem")[nMsg].InnerText;
                    string correcao = "";

                    // Correcao is read by index only when one exists at that position; otherwise it
                    // stays empty.
                    if (doc.GetElementsByTagName("Correcao").Count > nMsg)
                        correcao = doc.GetElementsByTagName("Correcao")[nMsg].InnerText;


                    if (codigo.Equals("E79"))
                    {
                        //Codigo	Descrição	Comentário
                        //E79	NFS-e já cancelada	Não é mais possível cancelar uma NFS-e que já esteja cancelada.
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (DataCancelamento == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // Entries are appended to whatever SituacaoInfo already held, one per line.
                    if (nMsg > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }
            }
        }

        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            #region Gerar o XML de Lote
            CancelarNfseEnvio cancelarNFSeEnvio = new CancelarNfseEnvio();

            cancelarNFSeEnvio.Pedido = new tcPedidoCancelamento();
            cancelarNFSeEnvio.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();
            tcInfPedidoCancelamento infPedidoCancelamento = cancelarNFSeEnvio.Pedido.InfPedidoCancelamento;
            // Convert.ToSByte throws when the value does not fit a signed byte (-128 to 127).
            infPedidoCancelamento.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            infPedidoCancelamento.Id = string.Format("C{0}", nfse.NumeroNFSe);
            tcIdentificacaoNfse identificacaoNfse = infPedidoCancelamento.IdentificacaoNfse = new tcIdentificacaoNfse();
            // Count() counts characters: 14 gives Cnpj, 11 gives Cpf.
            tcCpfCnpj cpfCnpjEmissor = new tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };
            identificacaoNfse.CpfCnpj = cpfCnpjEmissor;
            identificacaoNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            identificacaoNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            identificacaoNfse.Numero = nfse.NumeroNFSe;

            #endregion Gerar o XML de Lote

            return cancelarNFSeEnvio;
        }
    }
}
