/*
 * Queries the municipal service for the status of a note already sent, using the authenticity code
 * saved in NumeroProtocolo. Consultar_SituacaoLote builds a one-element query, serializes it to a
 * temporary XML file in the query folder and tidies that file. It then hands the file path to
 * Transmissao for the HTTP post. ProcessarRetorno reads the reply and writes the status, codes,
 * number and date back onto the same CAD_NFSe object, which is the only state the two methods
 * share.
 */
using System;
using System.IO;
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IPM_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.IPM_1_0;
using Evvavex.Util;

namespace Jalritor.NFS_e.IPM_1_0
{
    internal class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        { }

        /// <summary>
        /// Only codigo_autenticidade is filled. The other Pesquisa fields stay null, so
        /// XmlSerializer leaves them out of the request.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse,
                                                      X509Certificate2 certificado,
                                                      Path_Arquivos path_Arquivos)
        {
            Pesquisa consulta = new Pesquisa();
            // NumeroProtocolo holds the cod_verificador_autenticidade that a successful send or an
            // earlier query stored on the note.
            consulta.codigo_autenticidade = nfse.NumeroProtocolo;

            IPM_1_0.Serializacao.NFSe nfse_ = new IPM_1_0.Serializacao.NFSe();
            nfse_.pesquisa = consulta;

            // The file is named per note number and company. FileMode.Create below overwrites a
            // leftover file with the same name.
            string fileName_Envio = string.Format("consulta_situacao_lote_{0}_{1}.xml",
                                                  nfse.NumeroNota, nfse.CodEmpresas);

            // The path is joined with a backslash, so NFSe_Consulta is expected without a trailing
            // separator.
            string filePath_Envio = path_Arquivos.NFSe_Consulta + @"\" + fileName_Envio;

            XmlSerializer serializeObj = new XmlSerializer(typeof(IPM_1_0.Serializacao.NFSe));

            Stream reader = new FileStream(filePath_Envio, System.IO.FileMode.Create);
            StreamWriter writer = new StreamWriter(reader, System.Text.Encoding.UTF8);
            // Serialization writes to the FileStream directly. Closing it here flushes the file
            // before it is reloaded as an XmlDocument.
            serializeObj.Serialize(reader, nfse_);
            reader.Close();

            //se o arquivo existir ele irá gerar o envio
            if (File.Exists(filePath_Envio))
            {
                XmlDocument docXml = new XmlDocument();
                // Whitespace from the serializer's indentation is dropped on load, so the saved
                // request is compact.
                docXml.PreserveWhitespace = false;
                docXml.Load(filePath_Envio);
                // Both replacements remove the xsd/xsi namespace declarations that XmlSerializer
                // adds to the root element. Only the root and its data go out.
                docXml.InnerXml = docXml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                docXml.InnerXml = docXml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
               
                //Alterou para essa linha para que os caracteres especiais fossem alterados
                TextoHelper.SubstituiCaracteresHTML(docXml.ChildNodes[1].ChildNodes);

                // The cleaned document overwrites the same file, because Transmissao uploads from
                // a path, not from memory.
                docXml.Save(filePath_Envio);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The municipality's TOM code travels as the cidade form field together with the
                // service login.
                string xmlRetorno =  transmissao.ConsultarNFSe(nfse.Emi_CodigoTOM, filePath_Envio);

                ProcessarRetorno(xmlRetorno, nfse);

                // The request file is removed only after the reply has been processed. If
                // ProcessarRetorno throws, the file stays on disk.
                File.Delete(filePath_Envio);

            }

            
        }

        /// <summary>
        /// Decides success or error from the first codigo element. An error is a codigo element
        /// whose first five characters are not "00001". If there is no codigo element, or the first
        /// one starts with "00001", the reply counts as success.
        /// </summary>
        private void ProcessarRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            XmlDocument XMLResposta = new XmlDocument();
            XMLResposta.LoadXml(xmlRetorno);

            // Substring(0, 5) needs the first codigo text to have at least five characters.
            if (XMLHelper.VerificaExistenciaElementoTag(XMLResposta, "codigo") && XMLResposta.GetElementsByTagName("codigo")[0].InnerText.Substring(0, 5) != "00001")
            {
                // Every codigo text is appended to SituacaoInfo, one per line. For example, with
                // "00150 x" and "00200 y" the text "00150 x" + NewLine + "00200 y" is added after
                // whatever SituacaoInfo already held, because += is used rather than assignment.
                int i = 0;
                foreach (XmlElement elem in XMLResposta.GetElementsByTagName("codigo"))
                {
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += elem.InnerText;
                    i += 1;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "Processado com Sucesso";
                // The same authenticity code is stored as both protocol and verification code.
                // That is what the next status query sends as codigo_autenticidade.
                nfse.NumeroProtocolo = XMLResposta.GetElementsByTagName("cod_verificador_autenticidade")[0].InnerText;
                nfse.Codigo_Verificacao = XMLResposta.GetElementsByTagName("cod_verificador_autenticidade")[0].InnerText;
                nfse.NumeroNFSe = XMLResposta.GetElementsByTagName("numero_nfse")[0].InnerText;
                // data_nfse is converted with ConversorHelper.Date, and the result is kept as the
                // receipt date.
                nfse.DataRecebimento = ConversorHelper.Date(XMLResposta.GetElementsByTagName("data_nfse")[0].InnerText);
            }

        }


    }
}
