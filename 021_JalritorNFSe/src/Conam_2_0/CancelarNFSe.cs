/*
 * Cancels an issued NFSe with the Conam 2.0 web service. Gera_Cancelamento maps the CAD_NFSe into
 * a Sdt_cancelanfe request. Cancelar_NFSe serializes that request to a file in the cancellation
 * folder, cleans the XML and sends it through Transmissao.Cancelar. ProcessaRetorno then writes
 * the outcome back onto the same CAD_NFSe object. The temporary file is deleted only after the
 * response has been processed.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Conam_2_0.Serializacao;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System.Xml.Serialization;
using System.IO;
using System.Text;
using Evvavex.Util;

namespace Jalritor.NFS_e.Conam_2_0
{
    internal class CancelarNFSe : Cancelar
    {
        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        /// <summary>
        /// Runs the whole cancellation synchronously, and the caller sees the result only through
        /// the fields changed on nfse. A motivo over 100 characters throws before any file is
        /// written.
        /// </summary>
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Sdt_cancelanfe cancelarNFSe = Gera_Cancelamento(nfse);
            
            //Cria diretório de envio de Recepção NF armazena arquivo XML
            string nomeArquivo_Envio = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The name combines note number and company code, so a second cancellation for the
            // same pair overwrites the earlier file through FileMode.Create.
            string arquivo_envio = path_Arquivos.NFSe_Cancelamento + @"\" + nomeArquivo_Envio;
            XmlSerializer serial = new XmlSerializer(typeof(Sdt_cancelanfe));
            System.IO.Stream writer = new FileStream(arquivo_envio, FileMode.Create);
            StreamWriter sw = new StreamWriter(writer, Encoding.UTF8);
            // Serializes straight to the FileStream, and Close flushes it so the reload below
            // reads the complete document.
            serial.Serialize(writer, cancelarNFSe);
            writer.Close();

            if (System.IO.File.Exists(arquivo_envio))
            {
                XmlDocument xmlNfse = new XmlDocument();
                xmlNfse.PreserveWhitespace = false;
                xmlNfse.Load(arquivo_envio);
                // Assigning InnerXml reparses the document. These two replacements drop the xsd
                // and xsi namespace declarations that XmlSerializer puts on the root element.
                xmlNfse.InnerXml = xmlNfse.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlNfse.InnerXml = xmlNfse.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // After Load, child 0 is the XML declaration written by the serializer and child 1
                // is the root element, so this passes the root's children.
                TextoHelper.SubstituiCaracteresHTML(xmlNfse.ChildNodes[1].ChildNodes);
                xmlNfse.Save(arquivo_envio);

                //Envio de requisição para webservice de Cancelar NFSe
                Transmissao wsTranceRemessa = new Transmissao(_servicoNfse, certificado);
                // Transmissao strips the SOAP envelope and returns the inner response XML as a
                // string.
                string xmlRetorno = wsTranceRemessa.Cancelar(xmlNfse);

                //Processa dados de retorno
                ProcessaRetorno(xmlRetorno, nfse);
                // An exception from the request or from ProcessaRetorno leaves the file on disk.
                System.IO.File.Delete(arquivo_envio);
            }
        }

        /// <summary>
        /// Retorno is matched regardless of letter case, so true or TRUE marks the note Cancelado
        /// with the local time. Otherwise each Message is paired by index with the i-th Id and
        /// Description.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);
            if (doc.GetElementsByTagName("Retorno")[0].InnerXml.ToUpper().Equals("TRUE"))
            {
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                nfse.DataCancelamento = DateTime.Now;
            }
            else
            {
                if (doc.GetElementsByTagName("Message").Count > 0)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    string Id = string.Empty;
                    string Description = string.Empty;
                    for (int i = 0, qtd = doc.GetElementsByTagName("Message").Count; i < qtd; i++)
                    {
                        Id = doc.GetElementsByTagName("Id")[i].InnerText;
                        Description = doc.GetElementsByTagName("Description")[i].InnerText;
                        // A note the service reports as already cancelled is treated as cancelled
                        // even though the call failed, and its message is still appended below.
                        if (Description.Contains("Nota já está cancelada"))
                        {
                            if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                            {
                                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                                nfse.DataCancelamento = DateTime.Now;
                            }
                        }

                        if(i != 0)
                            nfse.SituacaoInfo += Environment.NewLine;

                        // Appends to whatever SituacaoInfo already held. Two messages give lines
                        // such as Erro:1 | Mensagem:A and Erro:2 | Mensagem:B, separated by a
                        // newline.
                        nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1}", Id, Description);
                    }
                }
            }

        }

        private Sdt_cancelanfe Gera_Cancelamento(CAD_NFSe nfse)
        {
            // A null MotivoCancelamento fails here with a NullReferenceException, before anything
            // is sent.
            if (nfse.MotivoCancelamento.Length > 100)
                throw new NFSeCustomException("O motivo do cancelamento deve ter no máximo 100 caracteres.");

            Sdt_cancelanfe cancelarnfse = new Sdt_cancelanfe();
            cancelarnfse.Login = new Sdt_cancelanfeLogin();
            cancelarnfse.Login.CodigoUsuario = nfse.TokenNFSeUsuario;
            cancelarnfse.Login.CodigoContribuinte = nfse.TokenNFSeEmpresa;

            cancelarnfse.Nota = new Sdt_cancelanfeNota();
            cancelarnfse.Nota.SerieRPS = nfse.SerieRPS;
            cancelarnfse.Nota.NumeroRps = nfse.NumeroRPS;
            // Removes the dot and turns the comma into the decimal point, so a value formatted as
            // 1.234,50 is sent as 1234.50.
            cancelarnfse.Nota.ValorNota = Evvavex.Util.FormatHelper.Valor(nfse.Base_Calculo, 2, 2).Replace(".", "").Replace(",", ".");
            cancelarnfse.Nota.MotivoCancelamento = nfse.MotivoCancelamento;
            cancelarnfse.Nota.PodeCancelarGuia = "S";

            return cancelarnfse;
        }
    }
}
