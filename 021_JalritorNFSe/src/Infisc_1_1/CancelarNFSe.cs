/*
 * Cancels an issued NFS-e and records the result on the same CAD_NFSe record. Cancelar_NFSe builds
 * a pedCancelaNFSe request and serializes it to the cancellation folder. It then strips namespace
 * declarations, signs the document, saves it and sends it through Transmissao.Cancelar.
 * ProcessaRetorno reads the status code from the response and updates Situacao, SituacaoInfo,
 * protocol and cancellation date. The request file is deleted afterwards.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Infisc_1_1.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Infisc_1_1
{
    class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {

        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            pedCancelaNFSe cancelamento = Gera_Cancelamento(nfse);

            String arqEnvio = String.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // FileMode.Create overwrites a previous request file for the same note and company.
            String arqEnvioCancelCompacto = path_Arquivos.NFSe_Cancelamento + @"\" + arqEnvio;

            //Grava o arquivo Xml
            XmlSerializer serializer = new XmlSerializer(typeof(pedCancelaNFSe));

            Stream stExt = new FileStream(arqEnvioCancelCompacto, FileMode.Create);
            StreamWriter stw = new StreamWriter(stExt, System.Text.Encoding.UTF8);
            serializer.Serialize(stExt, cancelamento);
            stExt.Close();

            //Efetua a correção da Tags do arquivo, pois o framework adiciona tags inválidas no Xml
            if (File.Exists(arqEnvioCancelCompacto))
            {
                XmlDocument docXML = new XmlDocument();
                docXML.PreserveWhitespace = false;

                docXML.Load(arqEnvioCancelCompacto);

                //Retira as tags para poder assinar digitalmente
                docXML.InnerXml = docXML.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                docXML.InnerXml = docXML.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

                // The signature targets the "motivo" element with an empty reference attribute
                // name; it follows the namespace removal so it covers the text as sent.
                var tagsSigs = new List<string> { "motivo" };
                var objAssinaXML = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps);
                docXML = objAssinaXML.Assinar(docXML, tagsSigs, "");

                docXML.Save(arqEnvioCancelCompacto);

                Transmissao transmitir = new Transmissao(_servicoNfse, certificado, nfse);
                String retorno = transmitir.Cancelar(docXML);

                ProcessaRetorno(retorno, nfse);

                // The file is deleted only after the response has been processed; if Cancelar or
                // ProcessaRetorno throws, the request file stays on disk.
                File.Delete(arqEnvioCancelCompacto);

            }
        }

        /// <summary>
        /// The response must be well-formed XML. Usually the real result is the text of a "return"
        /// element, parsed as a second document. For one municipality code, the escaped content of
        /// cancelarNotaFiscalResponse is unescaped, its UTF-8 declaration is removed, and its inner
        /// XML is loaded instead.
        /// </summary>
        private void ProcessaRetorno(String xmlRetorno, CAD_NFSe nfse)
        {
            XmlDocument xRet = new XmlDocument();
            XmlDocument xDados = new XmlDocument();
            xDados.LoadXml(xmlRetorno);            

            if (xDados.GetElementsByTagName("return").Count > 0)
            {
                xRet.LoadXml(xDados.GetElementsByTagName("return")[0].InnerText);
            }
            else if (nfse.Emi_Cod_MunicipioIBGE == 4318002 &&
                xmlRetorno.Contains("cancelarNotaFiscalResponse"))
            {
                xmlRetorno = UtilNfse.AjustaRetorno.SubstituiCaracteresEspeciaisHTML(xmlRetorno);
                xmlRetorno = xmlRetorno.Replace("<?xml version=\"1.0\" encoding=\"UTF-8\"?>","");

                XmlDocument xmlDocumento = UtilNfse.XMLHelper.CarregarXmlMemoria(xmlRetorno, false);

                var retornoCancelar =
                    xmlDocumento.GetElementsByTagName("cancelarNotaFiscalResponse")[0].InnerXml;

                xRet.LoadXml(retornoCancelar);
            }

            // If neither branch loaded a document, or it has no "sit" element, the record is left
            // unchanged; status values other than 200 and 100 also change nothing.
            if (xRet.GetElementsByTagName("sit").Count > 0)
            {
                string status = xRet.GetElementsByTagName("sit")[0].InnerText;

                switch (status)
                {
                    // Status 200 first marks the note Inconformidade and appends every "mot" text
                    // after a newline. A message containing "Error3619" switches the note to
                    // Cancelado and sets DataCancelamento, at most once thanks to the guard.
                    case "200":
                        nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                        int motCount = xRet.GetElementsByTagName("mot").Count;
                        string ret = string.Empty;

                        for (int i = 0; i < motCount; i++)
                        {
                            ret = xRet.GetElementsByTagName("mot")[i].InnerText;

                            if (ret.Contains("Error3619"))
                            {
                                if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                                {
                                    nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                                    nfse.DataCancelamento = DateTime.Now;
                                }
                            }


                            nfse.SituacaoInfo += Environment.NewLine;
                            nfse.SituacaoInfo += ret;
                        }

                        break;
                    case "100":
                        nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                        nfse.ProtocoloCancelamento = xRet.GetElementsByTagName("nProt")[0].InnerText;
                        var data = xRet.GetElementsByTagName("dhRecbto")[0].InnerText;
                        // An unparsable dhRecbto falls back to the current time.
                        nfse.DataCancelamento = DateTime.TryParse(data, out DateTime dt) ? dt : DateTime.Now;

                        break;
                }
            }
        }

        private pedCancelaNFSe Gera_Cancelamento(CAD_NFSe nfse)
        {
            // The issuer document goes in CNPJ and NumeroNFSe is used as the access key.
            pedCancelaNFSe pedCancNFSe = new pedCancelaNFSe();

            pedCancNFSe.CNPJ = nfse.Emi_CPF_CNPJ;
            pedCancNFSe.chvAcessoNFSe = nfse.NumeroNFSe;
            pedCancNFSe.motivo = "2"; //2 - Erro na emissão

            return pedCancNFSe;
        }
    }
}
