/*
 * Cancels an issued service invoice. Cancelar_NFSe builds a cancellation request from the CAD_NFSe
 * with Gera_Cancelamento and serializes it to a file in the NFSe_Cancelamento folder. It then
 * cleans and signs that file, sends it through Transmissao.Cancelar and hands the reply to
 * ProcessaRetorno, which writes the outcome back onto the same CAD_NFSe. The file on disk is the
 * working copy between serialization and sending, and it is deleted only after the reply has been
 * processed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;

namespace Jalritor.NFS_e.WebISS_1_0
{
    internal class CancelarNFSe : Cancelar
    {
        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        /// <summary>
        /// Results come back only as changes to nfse. Exceptions from signing, sending or parsing
        /// propagate to the caller and leave the request file on disk.
        /// </summary>
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var cancelarNfseEnvio = Gera_Cancelamento(nfse);

            // For NumeroNota 15 and CodEmpresas 2 the name is cancelamento_nfse_15_2.xml.
            // FileMode.Create overwrites a file left by an earlier attempt for the same note.
            var nom_arquivo = $"cancelamento_nfse_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml";
            var endArquivo = path_Arquivos.NFSe_Cancelamento + "\\" + nom_arquivo;
            var serializer = new XmlSerializer(typeof(WebISS_1_0.Serializacao.servico_cancelar_nfse_envio.CancelarNfseEnvio));
            Stream stream = new FileStream(endArquivo, FileMode.Create);
            var writer = new StreamWriter(stream, Encoding.UTF8);
            serializer.Serialize(stream, cancelarNfseEnvio);
            stream.Close();

            if (File.Exists(endArquivo))
            {
                var xmlDoc = new XmlDocument { PreserveWhitespace = false };
                xmlDoc.Load(endArquivo);
                // Removes the xsd and xsi namespace declarations that XmlSerializer adds to the
                // root element. This must happen before signing, because any change to the signed
                // content afterwards would no longer match the signature.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");

                // ChildNodes[1] is the root element; index 0 is the XML declaration written by the
                // serializer.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // Assina o XML
                var listaTags = new List<string>() { "InfPedidoCancelamento" };
                var asi = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Signs the InfPedidoCancelamento element, whose Id attribute Gera_Cancelamento
                // sets to C followed by the invoice number.
                xmlDoc = asi.Assinar(xmlDoc, listaTags, "Id");

                // The signed document is saved so the file holds exactly what is sent.
                xmlDoc.Save(endArquivo);

                // Envia
                var envia = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = envia.Cancelar(xmlDoc);

                ProcessaRetorno(xmlRetorno, nfse);

                File.Delete(endArquivo);
            }
        }

        /// <summary>
        /// A DataHora or DataHoraCancelamento element marks the invoice Cancelado. Any Codigo
        /// element then overrides that with Inconformidade unless one of the codes is E79. A reply
        /// with a date and code E79 ends Cancelado with the parsed date, while one with a date and
        /// any other code ends Inconformidade.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            var DataHora = string.Empty;
            if (xmlDoc.GetElementsByTagName("DataHora").Count > 0) 
                DataHora = xmlDoc.GetElementsByTagName("DataHora")[0].InnerText;
            else if (xmlDoc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
                DataHora = xmlDoc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;

            if (DataHora != string.Empty)
            {
                // A date that cannot be parsed falls back to the local current time instead of
                // failing.
                nfse.DataCancelamento = DateTime.TryParse(DataHora, out DateTime _DataHora) ? _DataHora : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                for (int i = 0, n = xmlDoc.GetElementsByTagName("Codigo").Count; i < n; ++i)
                {
                    var codigo = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Codigo and Mensagem are paired by position, so each Codigo needs a Mensagem
                    // at the same index; Correcao is optional.
                    var mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    var correcao = "";
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i) correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (codigo.Equals("E79"))
                    {
                        // Situacao was just set to Inconformidade, so this branch runs on the
                        // first E79. It takes the current time only when the reply gave no
                        // cancellation date.
                        if (!nfse.Situacao.Equals(TipoSituacaoNFSe.Cancelado))
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (DataHora == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // Messages are appended to whatever SituacaoInfo already holds, one per line
                    // from the second on.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += $"Erro:{codigo} | Mensagem:{mensagem} | Correção:{correcao}";
                }
            }
        }

        private Serializacao.servico_cancelar_nfse_envio.CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            var enviarLoteRpsEnvio = new Serializacao.servico_cancelar_nfse_envio.CancelarNfseEnvio();

            enviarLoteRpsEnvio.Pedido = new Serializacao.servico_cancelar_nfse_envio.tcPedidoCancelamento();
            enviarLoteRpsEnvio.Pedido.InfPedidoCancelamento = new Serializacao.servico_cancelar_nfse_envio.tcInfPedidoCancelamento();
            var pc = enviarLoteRpsEnvio.Pedido.InfPedidoCancelamento;
            pc.CodigoCancelamento = nfse.CodigoCancelamento.ToString();
            // NumeroNFSe 123 yields the Id C123, the value the signing step refers to.
            pc.Id = $"C{nfse.NumeroNFSe}";
            pc.IdentificacaoNfse = new Serializacao.servico_cancelar_nfse_envio.tcIdentificacaoNfse();
            pc.IdentificacaoNfse.Cnpj = nfse.Emi_CPF_CNPJ;
            pc.IdentificacaoNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            pc.IdentificacaoNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            pc.IdentificacaoNfse.Numero = nfse.NumeroNFSe;

            return enviarLoteRpsEnvio;
        }
    }
}
