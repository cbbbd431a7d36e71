/*
 * Cancels one issued note with the provider and records the outcome on the same CAD_NFSe object.
 * Gera_Cancelamento builds the request, which is serialized to a temporary file in the
 * cancellation folder. The file is then reloaded, has its accented characters replaced, has its
 * InfPedidoCancelamento element signed, is saved again and is sent through Transmissao.Cancelar.
 * ProcessaRetorno reads the response and sets Situacao, DataCancelamento and SituacaoInfo. The
 * temporary file is deleted only after the response has been processed, so an exception while
 * sending or parsing leaves it on disk.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.SystemPro_2_01.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;

namespace Jalritor.NFS_e.SystemPro_2_01
{
    internal class CancelarNFSe : Cancelar
    {
        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        /// <summary>
        /// Runs the whole cancellation: build, serialize, sign, send, then interpret. Each step
        /// depends on the file or document the previous step produced.
        /// </summary>
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelarNfseEnvio = Gera_Cancelamento(nfse);

            // The name depends only on NumeroNota and CodEmpresas, so two cancellations of the
            // same note for the same company use one path. FileMode.Create below overwrites any
            // earlier file.
            string nomeArquivo = String.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string issXml = path_Arquivos.NFSe_Cancelamento + "\\" + nomeArquivo;

            #region Serializa e monta o XML           

            //Busca xml a ser enviado e salva na pasta temporariamente
            XmlSerializer serializer = new XmlSerializer(typeof(SystemPro_2_01.Serializacao.CancelarNfseEnvio));
            Stream stream = new FileStream(issXml, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);
            serializer.Serialize(stream, cancelarNfseEnvio);
            // Closing the stream flushes the serialized bytes and releases the file handle, so the
            // File.Exists check and xmlDoc.Load can read the complete file.
            stream.Close();

            #endregion

            #region Assina e Envia o arquivo xml

            //Checa se XML a ser enviado existe
            if (File.Exists(issXml))
            {
                #region Assinar

                //Cria XmlDocument para manipulação (assinatura)
                XmlDocument xmlDoc = new XmlDocument();

                //Habilita para que as quebras de linha sejam válida para assinatura do documento
                xmlDoc.PreserveWhitespace = false;

                //Carrega o arquivo XML gerado para ser assinado
                xmlDoc.Load(issXml);

                //Resolve problemas nos acentos (ç ç â é etc) 
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes); //aplicar somente nodes de referencia

                //Tags que devem ser assinadas
                List<string> listaRefs = new List<string>();
                // Only this element is signed. Gera_Cancelamento puts an Id attribute on it set to
                // "C" followed by NumeroNFSe (note 123 gives "C123"), and the attribute name "Id"
                // is passed to the signer below.
                listaRefs.Add("InfPedidoCancelamento");

                //Assinar
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // The signed document replaces xmlDoc, so both the saved file and the transmitted
                // XML carry the signature.
                xmlDoc = assinar.Assinar(xmlDoc, listaRefs, "Id");

                //Salva XML assinado na pasta temporariamente
                xmlDoc.Save(issXml);

                #endregion

                #region Enviar para prefeitura

                //Envia o xml para o WebService da Cidade
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The raw response string is passed unchanged to ProcessaRetorno, which does its
                // own cleanup before parsing.
                string cancelamento = transmissao.Cancelar(xmlDoc);

                //Analisa a aplicação das regras de processamento do provedor com base na mensagem de retorno
                ProcessaRetorno(cancelamento, nfse);

                //Deleta o XML temporário
                File.Delete(issXml);

                #endregion
            }
            #endregion
        }

        /// <summary>
        /// Treats a DataHora or DataHoraCancelamento element as a successful cancellation, with
        /// DataHora checked first. Without either, any Codigo elements mark the note Inconformidade
        /// and are appended as messages. A code "L9" still turns the note to Cancelado. With
        /// neither dates nor codes, the note is left untouched.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            // The response is cleaned before LoadXml, which throws if the cleaned text still isn't
            // well-formed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlNfse = new XmlDocument();
            xmlNfse.LoadXml(xmlRetorno);

            string dataHora = string.Empty;

            if (xmlNfse.GetElementsByTagName("DataHora").Count > 0)
            {
                dataHora = xmlNfse.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (xmlNfse.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataHora = xmlNfse.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (dataHora != string.Empty)
            {                
                // A date text that TryParse cannot read under the current culture is replaced by
                // the current local time, so the note is still marked cancelled.
                nfse.DataCancelamento = DateTime.TryParse(dataHora, out var d) ? d : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else
            {
                //Verifica Erros, somente se as tags existirem
                if (xmlNfse.GetElementsByTagName("Codigo").Count > 0)
                {
                    // Set before the loop so that an "L9" code later in the same response can
                    // override it to Cancelado.
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                    for (int i = 0, ii = xmlNfse.GetElementsByTagName("Codigo").Count; i < ii; i++)
                    {
                        string codigo = xmlNfse.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                        // Mensagem is paired with Codigo by position, so the response is expected
                        // to carry one Mensagem for each Codigo.
                        string mensagem = xmlNfse.GetElementsByTagName("Mensagem")[i].InnerText;
                        string correcao = "";

                        // Correcao is optional; it is read by the same index as Codigo only when
                        // one exists at that position.
                        if (xmlNfse.GetElementsByTagName("Correcao").Count > i) correcao = xmlNfse.GetElementsByTagName("Correcao")[i].InnerText;

                        if (codigo.Equals("L9"))
                        {
                            // This guard sets DataCancelamento only at the first "L9", so repeated
                            // "L9" codes don't move the date.
                            if (nfse.Situacao != Entidade.TipoSituacaoNFSe.Cancelado)
                            {
                                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                                nfse.DataCancelamento = DateTime.Now;
                            }
                        }

                        // SituacaoInfo is appended to, not reset, so earlier text is kept and the
                        // first entry follows it directly. With two codes, the second entry goes
                        // on a new line.
                        if (i > 0) nfse.SituacaoInfo += Environment.NewLine;

                        nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                    }
                }
            }
        }

        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio cancelarNfseEnvio = new CancelarNfseEnvio();

            cancelarNfseEnvio.Pedido = new tcPedidoCancelamento();
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();

            tcInfPedidoCancelamento pedidoCanc = cancelarNfseEnvio.Pedido.InfPedidoCancelamento;

            // Convert.ToSByte throws OverflowException for values outside -128 to 127.
            pedidoCanc.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            // XmlSerializer emits an optional value-type member only when its matching Specified
            // flag is true.
            pedidoCanc.CodigoCancelamentoSpecified = true;
            // This Id is the attribute the signer uses to find the signed element.
            pedidoCanc.Id = string.Format("C{0}", nfse.NumeroNFSe);

            tcIdentificacaoNfse idNfse = pedidoCanc.IdentificacaoNfse = new tcIdentificacaoNfse();

            // More than 11 characters selects the Cnpj element, otherwise Cpf. A 14-digit document
            // gives Cnpj and an 11-digit one gives Cpf.
            tcCpfCnpj prest = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? SystemPro_2_01.Serializacao.ItemChoiceType.Cnpj : SystemPro_2_01.Serializacao.ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            idNfse.CpfCnpj = prest;
            idNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            idNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            idNfse.Numero = nfse.NumeroNFSe;

            return cancelarNfseEnvio;
        }

    }
}
