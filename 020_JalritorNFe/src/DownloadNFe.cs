/*
 * Requests full NF-e files for a list of access keys and saves each returned invoice as XML on
 * disk. BuscarNFe resolves the URL, has GerarXml serialize a TDownloadNFe holding every key, and
 * wraps it with CriarEnvelope in the SOAP template. It then validates and transmits the envelope
 * and passes the response to ProcessarRetorno. ProcessarRetorno reads each retNFe, rebuilds the
 * invoice document from whichever of three shapes it arrived in, and writes it under a folder
 * chosen by emission date. Results come back only through the NFeDownload object, in
 * CaminhoArquivo and MsgErro.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteDownloadNFe_v1_00;
using Jalritor.NF_e.UtilNFe;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.NF_e
{
    public class DownloadNFe
    {
        /// <summary>
        /// Este metodo envia uma solicitação de busca de arquivos de NFe na base de dados da SEFAZ.
        /// </summary>
        /// <param name="nfeDownload">Classe com os parâmetros de entrada.</param>
        public void BuscarNFe(NFeDownload nfeDownload, X509Certificate2 certificado)
        {
            // Failures anywhere, including an empty key list or an unknown Ambiente, end up only
            // as "Erro:" plus the message in MsgErro.
            try
            {
                string _URLConsulta = WebServiceURL.DefineURLDownload(nfeDownload);

                XmlDocument xmlDownload = GerarXml(nfeDownload, certificado);
                XmlDocument xmlEnvio = CriarEnvelope(xmlDownload, nfeDownload.CodUF.ToString());

                ValidarXml.ValidarXMLDownload(xmlEnvio);

                Transmissao t = new Transmissao();

                // TransmitirNFe4_00 is passed straight through to the transmission layer, while
                // the download request itself is always built with version Item100.
                XmlDocument retorno = t.TransmitirNFE(xmlEnvio, certificado, _URLConsulta, null, nfeDownload.TransmitirNFe4_00);
                ProcessarRetorno(nfeDownload, retorno);

            }
            catch (Exception ex)
            {
                nfeDownload.MsgErro = "Erro:" + ex.Message;
            }
        }

        /// <summary>
        /// Este metodo gera o XML de Download da NFE
        /// </summary>
        /// <param name="nfeDownload">Classe com os parâmetros de entrada.</param>
        /// <param name="certificado">Certificado.</param>
        /// <returns></returns>
        private XmlDocument GerarXml(NFeDownload nfeDownload, X509Certificate2 certificado)
        {
            TDownloadNFe obj = new TDownloadNFe();
            obj.versao = TVerDownloadNFe.Item100;
            string Amb = string.Format("Item{0}", nfeDownload.Ambiente);
            // Enum.Parse looks the member up by name, so Ambiente 1 maps to "Item1". A value with
            // no matching member throws ArgumentException, which BuscarNFe turns into MsgErro.
            obj.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), Amb);
            obj.CNPJ = nfeDownload.CNPJ;

            // All keys go into a single request, and an empty list is rejected before anything is
            // serialized.
            if (nfeDownload.ListaChaves.Count == 0)
                throw new Exception("A Lista de chaves precisa conter pelo menos 1 chave.");

            obj.chNFe = nfeDownload.ListaChaves.ToArray();

            XmlDocument doc = Serializacao.Serializar(obj, "http://www.portalfiscal.inf.br/nfe");
            return doc;
        }

        /// <summary>
        /// Este metodo cria o envelope SOAP de envio da Webservice de download de documentos
        /// </summary>
        /// <param name="xmlDownload">XML de Download a ser enviado</param>
        /// <param name="codUF">Código da UF</param>
        /// <returns>XML de envio</returns>
        private XmlDocument CriarEnvelope(XmlDocument xmlDownload, string codUF)
        {
            // Count() counts the characters of the template string, so an empty envelope throws
            // before LoadXml.
            if (SOAP_Envelopes.SOAP_NFe_DownlaodNFe.Count() == 0) throw new Exception("O envelope SOAP de download da NFe não foi localizado.");

            XmlDocument soapEnv = new XmlDocument();
            soapEnv.LoadXml(SOAP_Envelopes.SOAP_NFe_DownlaodNFe);

            if (soapEnv.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode cUFnode = soapEnv.GetElementsByTagName("cUF")[0];
                cUFnode.InnerText = codUF;
            }

            if (soapEnv.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode code = soapEnv.GetElementsByTagName("nfeDadosMsg")[0];
                // The first node of the request is removed before its InnerXml is copied into
                // nfeDadosMsg, and this change is made on the caller's document.
                xmlDownload.RemoveChild(xmlDownload.FirstChild);
                code.InnerXml = xmlDownload.InnerXml;
            }

            return soapEnv;
        }

        /// <summary>
        /// Este metodo processa o retorno da consulta gerando os aquivos na pasta padrão
        /// </summary>
        /// <param name="nfeDownload">Classe com os parâmetros de entrada.</param>
        /// <param name="xmlRetorno">XML de retorno.</param>
        public void ProcessarRetorno(NFeDownload nfeDownload, XmlDocument xmlRetorno)
        {
            // cStat is the first element with that name anywhere in the response, and stays empty
            // when none exists.
            string cStat = string.Empty;
            // Este elemento pode ser encontrado no XML
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string xMotivo = string.Empty;
            // Este elemento pode ser encontrado no XML
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            // 139 - Consulta processada com sucesso sem documentos selecionados. 
            // 140 - Consulta processada com sucesso com documentos selecionados. 
            if (cStat.Equals("139") || cStat.Equals("140"))
            {
                // Inside the loop, cStat and xMotivo are overwritten by each retNFe that carries
                // them and keep the previous values otherwise.
                foreach (XmlNode item in xmlRetorno.GetElementsByTagName("retNFe"))
                {
                    if (item["cStat"] != null)
                        cStat = item["cStat"].InnerText;

                    if (item["xMotivo"] != null)
                        xMotivo = item["xMotivo"].InnerText;

                    // A failing item status is recorded in MsgErro, but the item is still
                    // processed and saved if it holds a file. A later failing item replaces the
                    // message.
                    if (!cStat.Equals("139") && !cStat.Equals("140"))
                    {
                        nfeDownload.MsgErro = string.Format("{0} - {1}", cStat, xMotivo);
                    }

                    XmlDocument procNFe = new XmlDocument();
                    XmlDocument protNFe = new XmlDocument();
                    XmlDocument documento = new XmlDocument();

                    DateTime emissao = new DateTime();

                    XmlNode procNFeGrupoZip = item["procNFeGrupoZip"];
                    XmlNode procNFeZip = item["procNFeZip"];
                    XmlNode _procNFe = item["procNFe"];
                    string chNFe = string.Empty;
                    if (item["chNFe"] != null)
                        chNFe = item["chNFe"].InnerText;

                    // The shapes are tried in this order: separate gzip parts for NFe and protNFe,
                    // one gzip of the whole processed invoice, then plain procNFe XML. An item
                    // with none of them leaves documento empty, and nothing is saved.
                    if (procNFeGrupoZip != null)
                    {
                        // A missing NFeZip or protNFeZip leaves its XmlDocument empty, and the
                        // matching element below is then filled with an empty string.
                        XmlNode NFeZip = procNFeGrupoZip["NFeZip"];
                        if (NFeZip != null)
                        {
                            byte[] decodedBytes = new XmlHelper().DecompressGzip(NFeZip);
                            UTF8Encoding encoding = new UTF8Encoding();
                            string String_procNFe = encoding.GetString(decodedBytes);
                            procNFe.LoadXml(String_procNFe);
                        }

                        XmlNode protNFeZip = procNFeGrupoZip["protNFeZip"];
                        if (protNFeZip != null)
                        {
                            byte[] decodedBytes = new XmlHelper().DecompressGzip(protNFeZip);
                            UTF8Encoding encoding = new UTF8Encoding();
                            string String_protNFe = encoding.GetString(decodedBytes);
                            protNFe.LoadXml(String_protNFe);
                        }

                        // The loaded document supplies NFe and protNFe elements that receive the
                        // inner XML of the two decompressed parts.
                        documento.LoadXml(SOAP_Envelopes.NFE_Distribuicao);

                        if (documento.GetElementsByTagName("NFe").Count > 0)
                        {
                            string _NFe = string.Empty;
                            if (procNFe.GetElementsByTagName("NFe").Count > 0)
                                _NFe = procNFe.GetElementsByTagName("NFe")[0].InnerXml;

                            documento.GetElementsByTagName("NFe")[0].InnerXml = _NFe;
                        }

                        if (documento.GetElementsByTagName("protNFe").Count > 0)
                        {
                            string _protNFe = string.Empty;
                            if (protNFe.GetElementsByTagName("protNFe").Count > 0)
                                _protNFe = protNFe.GetElementsByTagName("protNFe")[0].InnerXml;

                            documento.GetElementsByTagName("protNFe")[0].InnerXml = _protNFe;
                        }

                        // The emission date is read from the decompressed NFe part. If it is
                        // absent or unparsable, emissao stays DateTime's default.
                        if (procNFe.GetElementsByTagName("dhEmi").Count > 0)
                            DateTime.TryParse(procNFe.GetElementsByTagName("dhEmi")[0].InnerText, out emissao);
                    }
                    else if (procNFeZip != null)
                    {
                        byte[] decodedBytes = new XmlHelper().DecompressGzip(procNFeZip);
                        UTF8Encoding encoding = new UTF8Encoding();
                        string String_procNFe = encoding.GetString(decodedBytes);

                        documento.LoadXml(String_procNFe);

                        if (documento.GetElementsByTagName("dhEmi").Count > 0)
                            DateTime.TryParse(documento.GetElementsByTagName("dhEmi")[0].InnerText, out emissao);
                    }
                    else if (_procNFe != null)
                    {
                        // Only the contents of procNFe are loaded, without the procNFe element
                        // itself.
                        documento.LoadXml(_procNFe.InnerXml);

                        if (documento.GetElementsByTagName("dhEmi").Count > 0)
                            DateTime.TryParse(documento.GetElementsByTagName("dhEmi")[0].InnerText, out emissao);
                    }

                    // CaminhoArquivo is first set to the folder for SalvarXML, then overwritten
                    // with the full file name. After the loop it holds the path of the last saved
                    // item.
                    if (documento.HasChildNodes)
                    {
                        nfeDownload.CaminhoArquivo = string.Format("{0}\\", new Patch_Arquivos(emissao, nfeDownload.Path_Salvar).NFeDownload_Retorno);
                        new XmlHelper().SalvarXML(documento, chNFe, nfeDownload.CaminhoArquivo, Tipo_Prefixo_Arquivo_NFE.dist_);
                        nfeDownload.CaminhoArquivo = string.Format("{0}{1}{2}.xml", nfeDownload.CaminhoArquivo, chNFe,
                            Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.dist_, true));
                    }
                }
            }
            else
            {
                // Any other top-level status, including an empty one when cStat is missing, ends
                // processing with just the message.
                nfeDownload.MsgErro = string.Format("{0} - {1}", cStat, xMotivo);
            }
        }
    }
}
