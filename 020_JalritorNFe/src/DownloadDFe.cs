/*
 * Queries the national distribution web service for fiscal documents addressed to a CNPJ or CPF,
 * and turns the answer into summary items. BuscarDocumentos resolves the URL and has GeraXML build
 * the distDFeInt request. It wraps the request with CriarEnvelope into the SOAP template,
 * validates and transmits it, then hands the response to ProcessarRetorno. ProcessarRetorno
 * decompresses each returned document and appends one DownloadDocFiscaisItens per new access key
 * to the caller's ListaItens. The DownloadDocFiscais object carries both input and output: NSU,
 * UltimoNSU, CaminhoArquivo and MsgErro are written back to it, and ProcessarRetorno may call
 * BuscarDocumentos again with that same object.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.NF_e
{
    public class DownloadDFe
    {

        /// <summary>
        /// Este metodo envia uma solicitação de busca de documentos fiscais destinados a empresa
        /// </summary>
        /// <param name="DocFiscais">Classe de entrada que contém informações</param>
        /// <param name="certificado">Certificado Digital Valido</param>
        public void BuscarDocumentos(DownloadDocFiscais DocFiscais, X509Certificate2 certificado)
        {
            // Every exception from building, validating, sending or reading the response is caught
            // here and only recorded in MsgErro as "Erro:" plus its message. Callers must check
            // MsgErro rather than expect a throw.
            try
            {
                string URL_Consulta = WebServiceURL.DefineURLDownloadDFe(DocFiscais);

                XmlDocument xml = new XmlDocument();
                // The request is serialized first, then replaced by the SOAP envelope that holds
                // it, so validation and transmission both work on the full envelope.
                xml = GeraXML(DocFiscais);
                xml = CriarEnvelope(xml, DocFiscais.CodUF.ToString());

                ValidarXml.ValidarXMLDownloadDFe(xml);

                Transmissao t = new Transmissao();
                XmlDocument retorno = t.TransmitirNFE(xml, certificado, URL_Consulta, null, false);

                // The certificate is passed on so that ProcessarRetorno can issue a follow-up
                // query through BuscarDocumentos.
                ProcessarRetorno(DocFiscais, retorno, certificado);

            }
            catch (Exception ex)
            {
                DocFiscais.MsgErro = "Erro:" + ex.Message;
            }
        }

        /// <summary>
        /// Este metodo gera o XML de Download da NFE
        /// </summary>
        /// <param name="DocFiscais">Classe de entrada que contém informações</param>
        /// <returns>XML</returns>
        private XmlDocument GeraXML(DownloadDocFiscais DocFiscais)
        {
            Schemas.leiauteDistDFe_1_01.distDFeInt obj = new Schemas.leiauteDistDFe_1_01.distDFeInt();
            obj.versao = Schemas.leiauteDistDFe_1_01.TVerDistDFe.Item101;
            // Enum members are looked up by name: Ambiente 1 gives "Item1", and CodUF 35 gives
            // "Item35".
            string Amb = string.Format("Item{0}", DocFiscais.Ambiente);
            obj.tpAmb = EnumHelper.RetornaEnum<Schemas.leiauteDistDFe_1_01.TAmb>(Amb);
            string UF = string.Format("Item{0}", DocFiscais.CodUF);
            obj.cUFAutor = EnumHelper.RetornaEnum<Schemas.leiauteDistDFe_1_01.TCodUfIBGE>(UF);
            obj.cUFAutorSpecified = true;

            // The length of the number picks the element. "12345678000199" (14 chars) is sent as
            // CNPJ, while "123456789" (9 chars) is sent as CPF "00123456789" after left-padding to
            // 11 digits.
            if (DocFiscais.CNPJ.ToString().Length > 11)
            {
                obj.ItemElementName = Schemas.leiauteDistDFe_1_01.ItemChoiceType.CNPJ;
                obj.Item = DocFiscais.CNPJ.ToString().PadLeft(14, '0');
            }
            else
            {
                obj.ItemElementName = Schemas.leiauteDistDFe_1_01.ItemChoiceType.CPF;
                obj.Item = DocFiscais.CNPJ.ToString().PadLeft(11, '0');
            }

            // Only one query form goes into Item1, in this priority: a specific access key, then a
            // single NSU, then everything after a last NSU.
            if (!string.IsNullOrEmpty(DocFiscais.chaveNFDownload))
            {
                Schemas.leiauteDistDFe_1_01.distDFeIntConsChNFe consulta = new Schemas.leiauteDistDFe_1_01.distDFeIntConsChNFe();
                consulta.chNFe = DocFiscais.chaveNFDownload;
                obj.Item1 = consulta;
            }
            else
            {
                if (DocFiscais.NSUUnico)
                {
                    Schemas.leiauteDistDFe_1_01.distDFeIntConsNSU consulta = new Schemas.leiauteDistDFe_1_01.distDFeIntConsNSU();
                    // NSU values are left-padded to 15 digits, so "42" becomes "000000000000042".
                    consulta.NSU = DocFiscais.NSU.PadLeft(15, '0');
                    obj.Item1 = consulta;
                }
                else
                {
                    // Without NSUUnico the NSU is sent as ultNSU, which asks for the documents
                    // after it rather than the one with that number.
                    Schemas.leiauteDistDFe_1_01.distDFeIntDistNSU consulta = new Schemas.leiauteDistDFe_1_01.distDFeIntDistNSU();
                    consulta.ultNSU = DocFiscais.NSU.PadLeft(15, '0');
                    obj.Item1 = consulta;
                }
            }

            XmlDocument doc = Serializacao.Serializar(obj, "http://www.portalfiscal.inf.br/nfe");

            return doc;
        }

        /// <summary>
        /// Este metodo cria o envelope SOAP de envio da Webservice de download de documentos do interesse
        /// </summary>
        /// <param name="xml">XML a ser enviado</param>
        /// <param name="codUF">Código do Estado</param>
        /// <returns></returns>
        private XmlDocument CriarEnvelope(XmlDocument xml, string codUF)
        {
            // Count() here is LINQ over the characters of the envelope string, so an empty
            // template stops the request before any parsing.
            if (SOAP_Envelopes.SOAP_DownloadDFe.Count() == 0) throw new Exception("O envelope SOAP de download da NFe não foi localizado.");

            XmlDocument soapEnv = new XmlDocument();
            soapEnv.LoadXml(SOAP_Envelopes.SOAP_DownloadDFe);

            // The cUF header is filled only when the template contains it.
            if (soapEnv.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode cUFnode = soapEnv.GetElementsByTagName("cUF")[0];
                cUFnode.InnerText = codUF;
            }

            if (soapEnv.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode code = soapEnv.GetElementsByTagName("nfeDadosMsg")[0];
                // The first node of the request is removed before its InnerXml is copied in. If
                // that node is an XML declaration, it could not sit inside nfeDadosMsg. This also
                // changes the caller's document.
                xml.RemoveChild(xml.FirstChild);
                code.InnerXml = xml.InnerXml;
            }

            return soapEnv;
        }

        /// <summary>
        /// Este metodo processa o retorno da consulta de downlod de DF-e, gerando os arquivos na pasta padrão
        /// </summary>
        /// <param name="DocFiscais">Classe de entrada que contém informações</param>
        /// <param name="xmlRetorno">XML com retorno</param>
        /// <param name="certificado">Certificado Digital Valido</param>
        public void ProcessarRetorno(DownloadDocFiscais DocFiscais, XmlDocument xmlRetorno, X509Certificate2 certificado)
        {
            Schemas.leiauteretDistDFe_1_01.retDistDFeInt obj = new Schemas.leiauteretDistDFe_1_01.retDistDFeInt();

            // If the result element is absent, obj stays the empty instance created above, so the
            // null check below only catches a deserialization that returned null.
            if (xmlRetorno.GetElementsByTagName("nfeDistDFeInteresseResult").Count > 0)
            {
                XmlNodeList code = xmlRetorno.GetElementsByTagName("nfeDistDFeInteresseResult");
                obj = Serializacao.XMLParaClasse<Schemas.leiauteretDistDFe_1_01.retDistDFeInt>(code[0].InnerXml);
            }

            if (obj == null) throw new Exception("Erro ao Processar Retorno.");

            // Only a query with neither NSU nor key takes this branch. When the response's ultNSU
            // differs from maxNSU, the query is repeated instead of reading this response.
            if (string.IsNullOrEmpty(DocFiscais.NSU) && string.IsNullOrEmpty(DocFiscais.chaveNFDownload))
            {
                if (obj.ultNSU != obj.maxNSU)
                {
                    // The new NSU is 50 below maxNSU, floored at 0: maxNSU 120 gives "70", and
                    // maxNSU 30 gives "0". The repeated call has a non-empty NSU, so it does not
                    // come back here.
                    DocFiscais.NSU = Math.Max(0, int.Parse(obj.maxNSU.ToString()) - 50).ToString();
                    BuscarDocumentos(DocFiscais, certificado);
                    // The return keeps this first response from being processed after the repeated
                    // call has already filled the object.
                    return;
                }
            }

            // Only status 138 is read further. Any other status is recorded with its reason, and
            // no items are added.
            if (!obj.cStat.Equals("138"))
            { DocFiscais.MsgErro = string.Format("Erro: {0} - {1}", obj.cStat, obj.xMotivo); return; }

            UTF8Encoding enc = new UTF8Encoding();
            Schemas.leiauteResumoNFe_1_01.resNFe resumo_NFe = new Schemas.leiauteResumoNFe_1_01.resNFe();
            Schemas._4_00.leiauteProcNFe_v4_00.TNfeProc nfeProc = new Schemas._4_00.leiauteProcNFe_v4_00.TNfeProc();
            Situacao_NFE situacao = Situacao_NFE.Emitida__Aguardando_Protocolo_ou_Denegada;

            // UltimoNSU is written before the loop, so it holds the response's value even if a
            // later document fails to load.
            DocFiscais.UltimoNSU = obj.ultNSU;

            // Each docZip is gzip-decompressed and decoded as UTF-8 before parsing. Documents
            // containing neither resNFe nor nfeProc are skipped.
            foreach (var item in obj.loteDistDFeInt.docZip)
            {
                XmlHelper helper = new XmlHelper();
                byte[] xmlResp = helper.DecompressGzip(item.Value);
                string xmlRespStr = enc.GetString(xmlResp);

                XmlDocument xmlResp1 = new XmlDocument();
                xmlResp1.LoadXml(xmlRespStr);

                if (xmlResp1.GetElementsByTagName("resNFe").Count > 0 || xmlResp1.GetElementsByTagName("nfeProc").Count > 0)
                {
                    // A summary is deserialized as is, while a full processed invoice is mapped
                    // onto a new resNFe, so both go through the same list-building code below.
                    if (xmlResp1.GetElementsByTagName("resNFe").Count > 0)
                    {
                        resumo_NFe = Serializacao.XMLParaClasse<Schemas.leiauteResumoNFe_1_01.resNFe>(xmlRespStr);
                    }
                    else
                    {
                        nfeProc = Serializacao.XMLParaClasse<Schemas._4_00.leiauteProcNFe_v4_00.TNfeProc>(xmlRespStr);

                        resumo_NFe = new Schemas.leiauteResumoNFe_1_01.resNFe();
                        // The infNFe Id is the access key behind a three-character prefix, which
                        // Substring(3) drops.
                        resumo_NFe.chNFe = nfeProc.NFe.infNFe.Id.Substring(3);
                        resumo_NFe.Item = nfeProc.NFe.infNFe.emit.Item;
                        resumo_NFe.xNome = nfeProc.NFe.infNFe.emit.xNome;
                        resumo_NFe.dhEmi = nfeProc.NFe.infNFe.ide.dhEmi;
                        // Casts between the two generated enums by underlying value, so it relies
                        // on both listing their members in the same order.
                        resumo_NFe.tpNF = (Schemas.leiauteResumoNFe_1_01.resNFeTpNF)nfeProc.NFe.infNFe.ide.tpNF;
                        resumo_NFe.vNF = nfeProc.NFe.infNFe.total.ICMSTot.vNF;
                        // A full invoice file carries no summary status of its own, so this code
                        // fixes it to Item1. The switch below then always lists such invoices as
                        // Uso_Autorizado.
                        resumo_NFe.cSitNFe = Schemas.leiauteResumoNFe_1_01.resNFeCSitNFe.Item1;

                        // Se foi solicitado download de uma unica nota específica, salva o XML no diretório padrão.
                        if (!string.IsNullOrEmpty(DocFiscais.chaveNFDownload))
                        {
                            DateTime emissao;
                            emissao = new DateTime();
                            // If dhEmi does not parse, emissao stays DateTime's default value. The
                            // date chooses the folder through Patch_Arquivos.
                            DateTime.TryParse(nfeProc.NFe.infNFe.ide.dhEmi, out emissao);
                            string Caminho = string.Format("{0}\\", new Patch_Arquivos(emissao, DocFiscais.Path_Salvar).NFeDownload_Retorno);
                            // CaminhoArquivo is built from folder, key and the dist_ prefix
                            // description. SalvarXML below receives the key taken from Id, the
                            // folder and the same prefix.
                            DocFiscais.CaminhoArquivo = string.Format("{0}{1}{2}.xml", Caminho,
                                DocFiscais.chaveNFDownload, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.dist_, true));

                            XmlDocument doc = new XmlDocument();
                            doc.LoadXml(xmlRespStr);

                            new XmlHelper().SalvarXML(doc, nfeProc.NFe.infNFe.Id.Substring(3), Caminho, Tipo_Prefixo_Arquivo_NFE.dist_);
                        }
                    }

                    // A key already in ListaItens, from an earlier call or an earlier document of
                    // this batch, is not added again; the first entry kept stays.
                    int ct = DocFiscais.ListaItens.Where(i => i.ChaveNFeId == resumo_NFe.chNFe).Count();

                    if (ct == 0)
                    {

                        // situacao is declared outside the loop, so a cSitNFe outside these three
                        // cases keeps the value left by the previous document, or the initial
                        // value for the first one.
                        switch (resumo_NFe.cSitNFe)
                        {
                            case Schemas.leiauteResumoNFe_1_01.resNFeCSitNFe.Item1:
                                situacao = Situacao_NFE.Uso_Autorizado;
                                break;
                            case Schemas.leiauteResumoNFe_1_01.resNFeCSitNFe.Item2:
                                situacao = Situacao_NFE.Uso_Cancelado;
                                break;
                            case Schemas.leiauteResumoNFe_1_01.resNFeCSitNFe.Item3:
                                situacao = Situacao_NFE.Uso_Denegado;
                                break;
                        }

                        List<DownloadDocFiscaisItens> ListaNFe = DocFiscais.ListaItens;
                        DownloadDocFiscaisItens NFe = new DownloadDocFiscaisItens();
                        NFe.ChaveNFeId = resumo_NFe.chNFe;
                        NFe.Emit_CNPJCPF = resumo_NFe.Item;
                        NFe.Emit_NomeRazaoSocial = resumo_NFe.xNome;
                        NFe.DataHoraEmissao = FormatHelper.Data(resumo_NFe.dhEmi);
                        NFe.TipoEmissao = ConversorHelper.Int(EnumHelper.RetornaXmlAttributeDoEnumerado(resumo_NFe.tpNF, typeof(Schemas.leiauteResumoNFe_1_01.resNFeTpNF)));
                        NFe.ValorTotal = ConversorHelper.Decimal_SeparadorPonto(resumo_NFe.vNF);
                        NFe.UsoAutorizado = situacao;
                        // The NSU comes from the docZip wrapper, not from the decompressed
                        // document.
                        NFe.NSU = item.NSU;
                        // In the 44-digit access key, the invoice number starts at 0-based index
                        // 25, after state, year-month, issuer CNPJ, model and series (2+4+14+2+3 =
                        // 25), and takes 9 digits.
                        NFe.NumeroNFe = ConversorHelper.Int(resumo_NFe.chNFe.ToString().Substring(25, 9));
                        ListaNFe.Add(NFe);
                    }
                }
            }
        }
    }
}
