/*
 * Queries the fiscal-document distribution web service for documents of interest to one CNPJ or
 * CPF and turns the reply into items on the entity passed in. BuscarDocumentos builds the request
 * with GeraXML, wraps it with CriarEnvelope, validates and transmits it with the certificate, then
 * hands the reply to ProcessarRetorno. ProcessarRetorno can save the raw reply and each unzipped
 * document through SalvarArquivosRetorno, then writes the status and NSU counters back to the
 * entity and decodes each gzip docZip into ListaItens. The entity is the only shared state: it
 * carries the inputs (NSU, key, CNPJ, environment, UF) and receives every output, including CStat,
 * MsgErro, UltimoNSU, MaximoNSU, ListaItens and CaminhoArquivo.
 */
using System;
using System.Linq;
using System.Text;
using System.Xml.Serialization;
using System.Xml;
using System.Security.Cryptography.X509Certificates;

using Jalritor.Util;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas;
using Jalritor.NF_e.UtilNFe;

using _4_00 = Jalritor.NF_e.Schemas._4_00;
using leiauteDistDFe_1_01 = Jalritor.NF_e.Schemas.leiauteDistDFe_1_01;
using leiauteretDistDFe_1_01 = Jalritor.NF_e.Schemas.leiauteretDistDFe_1_01;
using leiauteResumoNFe_1_01 = Jalritor.NF_e.Schemas.leiauteResumoNFe_1_01;

namespace Jalritor.NF_e
{
    public class DistribuicaoDFe
    {
        /// <summary>
        /// Buscar documentos para Distribuição
        /// </summary>
        /// <param name="docFiscais"></param>
        public void BuscarDocumentos(Entidade.DistribuicaoDFe DocFiscais, X509Certificate2 certificado)
        {
            // Every failure in URL lookup, request building, validation, transmission or reply
            // processing ends here and is only reported through MsgErro, so callers must check
            // MsgErro rather than expect an exception.
            try
            {
                //Define a URL para o download
                string EnderecoWsdl = WebServiceURL.DefineURLDownloadDFe(DocFiscais);

                //Gera o XML
                XmlDocument doc = new XmlDocument();
                doc = GeraXML(DocFiscais);

                //Cria o envelope já com a string do XML
                doc = CriarEnvelope(doc, DocFiscais.CodUF.ToString());
                // Validation runs on the full SOAP envelope, after the payload has been inserted,
                // so an invalid request throws before anything is sent.
                ValidarXml.ValidarXMLDownloadDFe(doc);

                Transmissao ws = new Transmissao();
                // The reply document and the certificate go on to ProcessarRetorno; the
                // certificate is passed so that a follow-up query can be sent from there.
                var retorno = ws.TransmitirNFE(doc, certificado, EnderecoWsdl, null, false);
                //-----------------------------------------------------------------------------
                ProcessarRetorno(DocFiscais, retorno, certificado);
            }
            catch (Exception ex)
            {
                // The text from TrataErroExcecao is appended after a fixed prefix, so MsgErro
                // always starts with "Erro:" on this path.
                DocFiscais.MsgErro = "Erro: Não foi possível realizar a busca do xml, " + new NotaFiscalHelper().TrataErroExcecao(ex.Message);
            }
        }

        /// <summary>
        /// Gerar o XML para a busca dos Documentos
        /// </summary>
        /// <param name="DocFiscais"></param>
        /// <returns></returns>
        private XmlDocument GeraXML(Entidade.DistribuicaoDFe DocFiscais)
        {
            // Request version 1.01 is fixed; the environment and UF enum members are found by
            // name, so both values must match an existing "Item" member, e.g. Ambiente 2 gives
            // "Item2".
            leiauteDistDFe_1_01.distDFeInt xmlDistDFeInt = new leiauteDistDFe_1_01.distDFeInt();
            xmlDistDFeInt.versao = leiauteDistDFe_1_01.TVerDistDFe.Item101;
            string campo = string.Format("Item{0}", DocFiscais.Ambiente);
            xmlDistDFeInt.tpAmb = EnumHelper.RetornaEnum<leiauteDistDFe_1_01.TAmb>(campo);
            campo = string.Format("Item{0}", DocFiscais.CodUF);
            xmlDistDFeInt.cUFAutor = EnumHelper.RetornaEnum<leiauteDistDFe_1_01.TCodUfIBGE>(campo);
            xmlDistDFeInt.cUFAutorSpecified = true;
            // The number of digits decides the identifier type: more than 11 digits is sent as a
            // CNPJ left-padded to 14, e.g. 1234567000190 becomes "01234567000190"; 11 digits or
            // fewer is sent as a CPF padded to 11.
            if (DocFiscais.CNPJ.ToString().Length > 11)
            {
                xmlDistDFeInt.ItemElementName = leiauteDistDFe_1_01.ItemChoiceType.CNPJ;
                xmlDistDFeInt.Item = DocFiscais.CNPJ.ToString().PadLeft(14, '0');
            }
            else
            {
                xmlDistDFeInt.ItemElementName = leiauteDistDFe_1_01.ItemChoiceType.CPF;
                xmlDistDFeInt.Item = DocFiscais.CNPJ.ToString().PadLeft(11, '0');
            }

            //--------------------------------------------
            string nsu = string.IsNullOrWhiteSpace(DocFiscais.NSU) ? "1" : DocFiscais.NSU;

            // Query modes in priority order: an access key asks for that one document, NSUUnico
            // asks for exactly the given NSU, and otherwise the service returns documents after
            // the given last NSU. A blank NSU is treated as "1".
            if (!string.IsNullOrEmpty(DocFiscais.chaveNFDownload))
            {
                leiauteDistDFe_1_01.distDFeIntConsChNFe consChNFe = new leiauteDistDFe_1_01.distDFeIntConsChNFe();
                consChNFe.chNFe = DocFiscais.chaveNFDownload;
                xmlDistDFeInt.Item1 = consChNFe;
            }
            else if (DocFiscais.NSUUnico)
            {
                leiauteDistDFe_1_01.distDFeIntConsNSU consNsu = new leiauteDistDFe_1_01.distDFeIntConsNSU();
                // NSU fields are 15 digits wide, so "1" becomes "000000000000001".
                consNsu.NSU = nsu.PadLeft(15, '0');
                xmlDistDFeInt.Item1 = consNsu;
            }
            else
            {
                leiauteDistDFe_1_01.distDFeIntDistNSU distNsu = new leiauteDistDFe_1_01.distDFeIntDistNSU();
                distNsu.ultNSU = nsu.PadLeft(15, '0');
                xmlDistDFeInt.Item1 = distNsu;
            }

            return Serializacao.Serializar(xmlDistDFeInt, "http://www.portalfiscal.inf.br/nfe");
        }

        /// <summary>
        /// Criar Envelope para buscar os documentos
        /// </summary>
        /// <param name="xml"></param>
        /// <param name="codUF"></param>
        /// <returns></returns>
        private XmlDocument CriarEnvelope(XmlDocument xml, string codUF)
        {
            // An empty envelope template throws before any XML is parsed, and the message reaches
            // MsgErro through the caller's catch.
            if (SOAP_Envelopes.SOAP_DownloadDFe.Count() == 0)
                throw new Exception("O envelope SOAP de download da NFe não foi localizado.");

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(SOAP_Envelopes.SOAP_DownloadDFe);

            // inserindo o código da UF
            if (doc.GetElementsByTagName("cUF").Count > 0)
            {
                // The UF code is written only when the template has a cUF element; otherwise the
                // template value stays as it is.
                XmlNode cUF = doc.GetElementsByTagName("cUF")[0];
                cUF.InnerText = codUF;
            }

            // inserindo a NFe
            if (doc.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode nfeDadosMsg = doc.GetElementsByTagName("nfeDadosMsg")[0];
                // The first child node of the request is removed and only the remaining nodes are
                // copied into nfeDadosMsg; this changes the document that was passed in.
                xml.RemoveChild(xml.FirstChild);
                nfeDadosMsg.InnerXml = xml.InnerXml;
            }
            // When the template has no nfeDadosMsg, the envelope is returned without the request
            // inside it.
            return doc;
        }

        /// <summary>
        /// Processar o retorno para a distribuição de DFe
        /// </summary>
        /// <param name="DocFiscais"></param>
        /// <param name="xmlRetorno"></param>
        private void ProcessarRetorno(Entidade.DistribuicaoDFe DocFiscais, XmlDocument xmlRetorno, X509Certificate2 certificado)
        {
            // When the reply has no nfeDadosMsg result element, this empty instance is kept and
            // processed with blank fields; the null check below only catches a null result from
            // deserialization.
            leiauteretDistDFe_1_01.retDistDFeInt dist = new leiauteretDistDFe_1_01.retDistDFeInt();
            if (xmlRetorno.GetElementsByTagName("nfeDistDFeInteresseResult").Count > 0)
            {
                XmlNodeList nodes = xmlRetorno.GetElementsByTagName("nfeDistDFeInteresseResult");
                dist = Serializacao.XMLParaClasse<leiauteretDistDFe_1_01.retDistDFeInt>(nodes[0].InnerXml);
            }

            if (dist == null)
                throw new Exception("Erro ao Processar Retorno.");

            // Saving runs before the status is checked, so rejected replies are also written when
            // saving is enabled.
            SalvarArquivosRetorno(DocFiscais, dist, xmlRetorno);

            DocFiscais.CStat = dist.cStat;
            //'138'	Tem documento com as informações - verifique o conteúdo dele;

            if (string.IsNullOrEmpty(DocFiscais.NSU) && string.IsNullOrEmpty(DocFiscais.chaveNFDownload))
            {
                // mais documento a ser baixado, ao menos a primeira vez sempre vinha com ultNSU diferente do maxNSU fazendo dar erro em notas dos usuarios
                if (dist.ultNSU != dist.maxNSU)
                {
                    // On a first plain query (no NSU, no key) where ultNSU differs from maxNSU,
                    // the query is repeated starting 50 below maxNSU, clamped at 0. For example,
                    // maxNSU 120 gives NSU "70" and maxNSU 30 gives "0". The repeated call sets a
                    // non-empty NSU, so it cannot enter this branch again.
                    DocFiscais.NSU = Math.Max(0, int.Parse(dist.maxNSU.ToString()) - 50).ToString();
                    BuscarDocumentos(DocFiscais, certificado);
                    // The documents in this first reply are dropped; the nested call fills the
                    // entity, including MsgErro on failure.
                    return;
                }
            }

            // Any status other than 138 is an error. MaximoNSU is always copied, but UltimoNSU is
            // copied only for status 589 or when ultNSU converts to a positive number, so a zero
            // keeps the earlier value.
            if (!dist.cStat.Equals("138"))
            {
                DocFiscais.MsgErro = string.Format("Erro: {0} - {1}", dist.cStat, dist.xMotivo);
                if (dist.cStat.Equals("589"))    //589	- Rejeição: O NSU informado é superior ao maior NSU da base da SEFAZ;
                {
                    DocFiscais.UltimoNSU = dist.ultNSU;
                }
                else if (ConversorHelper.Int(dist.ultNSU) > 0)
                {
                    DocFiscais.UltimoNSU = dist.ultNSU;
                }
                DocFiscais.MaximoNSU = dist.maxNSU;
            }
            else
            {
                //; '138'	Tem documento com as informações - verifique o conteúdo dele;
                UTF8Encoding enc = new UTF8Encoding();
                // These initial instances are replaced for each document, and resumo is reset to
                // null inside the loop.
                leiauteResumoNFe_1_01.resNFe resumo = new leiauteResumoNFe_1_01.resNFe();
                _4_00.leiauteProcNFe_v4_00.TNfeProc nfeProc = new _4_00.leiauteProcNFe_v4_00.TNfeProc();

                // Declared outside the loop, so a resumo whose cSitNFe matches none of the three
                // cases keeps the previous document's situation, or the default for the first one.
                Situacao_NFE situacao = default(Situacao_NFE);

                // On success both counters are copied as they are, so the caller can continue from
                // UltimoNSU on the next query.
                DocFiscais.UltimoNSU = dist.ultNSU;
                DocFiscais.MaximoNSU = dist.maxNSU;

                //Lista do Leiaute Resumo da NFe
                //Lista do Leiaute da DistDFeInt
                XmlDocument xmlParaSalvar = new XmlDocument();
                XmlDocument xmlResumo = null;

                //Percorre o XML para pegar somente os campos com a InnerXml e colocar no Bloco xml da tag XMLNFe da Classe DistrbuicaoNFe
                foreach (leiauteretDistDFe_1_01.retDistDFeIntLoteDistDFeIntDocZip item in dist.loteDistDFeInt.docZip)
                {
                    //decodificação do gzip
                    var gzip = item.Value;
                    // The compressed payload is decompressed and then decoded as UTF-8 before it
                    // is parsed.
                    var gzipReturn = new XmlHelper().DecompressGzip(gzip);
                    var result = enc.GetString(gzipReturn);

                    xmlParaSalvar = new XmlDocument();
                    xmlParaSalvar.LoadXml(result);

                    // Reset for each document so that a summary or full XML from the previous
                    // document cannot be added again.
                    resumo = null;
                    xmlResumo = null;
                    // Only document summaries, full processed NFe and event documents are handled;
                    // any other schema is ignored. If a document contains more than one of these,
                    // resNFe wins, then nfeProc.
                    if (xmlParaSalvar.GetElementsByTagName("resNFe").Count > 0 ||
                        xmlParaSalvar.GetElementsByTagName("nfeProc").Count > 0 ||
                        xmlParaSalvar.GetElementsByTagName("procEventoNFe").Count > 0)
                    {
                        if (xmlParaSalvar.GetElementsByTagName("resNFe").Count > 0)
                        {
                            // Summaries are used as they are and leave XMLNFe null.
                            resumo = Serializacao.XMLParaClasse<leiauteResumoNFe_1_01.resNFe>(result);
                        }
                        else if (xmlParaSalvar.GetElementsByTagName("nfeProc").Count > 0)
                        {
                            nfeProc = Serializacao.XMLParaClasse<_4_00.leiauteProcNFe_v4_00.TNfeProc>(result);
                            // A full NFe is kept only when its recipient identifier equals the
                            // entity's CNPJ; documents for any other recipient are skipped.
                            if (!nfeProc.NFe.infNFe.dest.Item.Equals(DocFiscais.CNPJ))
                            {
                                // se o CNPJ não for o mesmo, pula
                                continue;
                            }

                            resumo = new leiauteResumoNFe_1_01.resNFe();
                            // The Id attribute is "NFe" followed by the 44-digit key, so removing
                            // the first three characters leaves the key.
                            resumo.chNFe = nfeProc.NFe.infNFe.Id.Substring(3);
                            resumo.Item = nfeProc.NFe.infNFe.emit.Item;
                            resumo.xNome = nfeProc.NFe.infNFe.emit.xNome;
                            resumo.dhEmi = nfeProc.NFe.infNFe.ide.dhEmi;
                            resumo.tpNF = (leiauteResumoNFe_1_01.resNFeTpNF)nfeProc.NFe.infNFe.ide.tpNF;
                            resumo.vNF = nfeProc.NFe.infNFe.total.ICMSTot.vNF;
                            // A full processed NFe is always marked as authorized, so it maps to
                            // Uso_Autorizado below.
                            resumo.cSitNFe = leiauteResumoNFe_1_01.resNFeCSitNFe.Item1;

                            // The full XML is kept so that the list item carries it in XMLNFe.
                            xmlResumo = new XmlDocument();
                            xmlResumo.LoadXml(result);

                            // Only a download by key writes the full XML to a folder based on the
                            // emission date; if dhEmi does not parse, the folder uses the default
                            // DateTime. CaminhoArquivo is built as folder + key + dist prefix
                            // description + ".xml".
                            if (!string.IsNullOrEmpty(DocFiscais.chaveNFDownload))
                            {
                                DateTime dataEmissao;
                                dataEmissao = new DateTime();
                                DateTime.TryParse(nfeProc.NFe.infNFe.ide.dhEmi, out dataEmissao);
                                var pathBase = string.Format(@"{0}\", new Patch_Arquivos(dataEmissao, DocFiscais.Path_Salvar).NFeDownload_Retorno);
                                DocFiscais.CaminhoArquivo = string.Format(@"{0}{1}{2}.xml", pathBase, DocFiscais.chaveNFDownload, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.dist_, true));
                                new XmlHelper().SalvarXML(xmlResumo, nfeProc.NFe.infNFe.Id.Substring(3), pathBase, Tipo_Prefixo_Arquivo_NFE.dist_);
                            }

                        }
                        else if (xmlParaSalvar.GetElementsByTagName("procEventoNFe").Count > 0)
                        {
                            // verificar se é cancelamento para atualizar a lista principal mesmo sem a nota completa
                            // lista principal com nota completa é utilizada para nota cedida
                            if (xmlParaSalvar.GetElementsByTagName("descEvento").Count > 0)
                            {
                                // Only cancellation events, matched case-insensitively, add an
                                // item: it uses the first chNFe, an empty emitter, zero value, the
                                // current date and Uso_Cancelado, so the main list shows the
                                // cancellation even without the full note.
                                if (xmlParaSalvar.GetElementsByTagName("descEvento")[0].InnerText.ToLower() == "cancelamento")
                                {
                                    DocFiscais.ListaItens.Add(new DistribuicaoDFeItens
                                    {
                                        ChaveNFeId = xmlParaSalvar.GetElementsByTagName("chNFe")[0].InnerText,
                                        Emit_CNPJCPF = "",
                                        Emit_NomeRazaoSocial = "",
                                        DataHoraEmissao = FormatHelper.Data(),
                                        TipoEmissao = 1,
                                        ValorTotal = 0,
                                        Situacao = Situacao_NFE.Uso_Cancelado,
                                        NSU = item.NSU,
                                        NumeroNFe = 0
                                    });
                                }
                            }
                            // Every event document stops here, whether or not it added an item.
                            continue;
                        }

                        if (resumo != null)
                        {
                            // cSitNFe 1, 2 and 3 map to authorized, cancelled and denied.
                            switch (resumo.cSitNFe)
                            {
                                case leiauteResumoNFe_1_01.resNFeCSitNFe.Item1:
                                    situacao = Situacao_NFE.Uso_Autorizado;
                                    break;
                                case leiauteResumoNFe_1_01.resNFeCSitNFe.Item2:
                                    situacao = Situacao_NFE.Uso_Cancelado;
                                    break;
                                case leiauteResumoNFe_1_01.resNFeCSitNFe.Item3:
                                    situacao = Situacao_NFE.Uso_Denegado;
                                    break;
                            }

                            // NumeroNFe takes the 9 digits at positions 25 to 33 of the 44-digit
                            // key, the note number field; for example "000001234" gives 1234.
                            // TipoEmissao is the tpNF enum's XmlEnum text converted to an int.
                            DocFiscais.ListaItens.Add(new DistribuicaoDFeItens
                            {
                                ChaveNFeId = resumo.chNFe,
                                Emit_CNPJCPF = resumo.Item,
                                Emit_NomeRazaoSocial = resumo.xNome,
                                DataHoraEmissao = FormatHelper.Data(resumo.dhEmi),
                                TipoEmissao = ConversorHelper.Int(EnumHelper.RetornaXmlAttributeDoEnumerado(resumo.tpNF, typeof(leiauteResumoNFe_1_01.resNFeTpNF))),
                                ValorTotal = ConversorHelper.Decimal_SeparadorPonto(resumo.vNF),
                                Situacao = situacao,
                                NSU = item.NSU,
                                NumeroNFe = ConversorHelper.Int(resumo.chNFe.ToString().Substring(25, 9)),
                                XMLNFe = xmlResumo != null ? xmlResumo.InnerXml : null
                            });
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Salvar o XML de retorno
        /// </summary>
        /// <param name="docFiscais"></param>
        /// <param name="retDist"></param>
        private void SalvarArquivosRetorno(Entidade.DistribuicaoDFe docFiscais, leiauteretDistDFe_1_01.retDistDFeInt retDist, XmlDocument xmlRetorno)
        {
            //Salvar arquivo XML de retorno
            if (docFiscais.SalvarXMLsConsulta != true) return;
            // The folder comes from the current date, with "Entrada" in the download path replaced
            // by "RetornoConsultaNotasDestinadas".
            var pastaRetorno = string.Format(@"{0}\", new Patch_Arquivos(DateTime.Now, docFiscais.Path_Salvar)
                .NFeDownload_Retorno.Replace("Entrada", "RetornoConsultaNotasDestinadas"));
            // The suffix is only the fractional seconds with trailing zeros trimmed, so it can be
            // empty when the fraction is zero.
            var nomeArquivoRetorno = docFiscais.CNPJ + "_" + DateTime.Now.ToString("FFFFFFF");
            new XmlHelper().SalvarXML(xmlRetorno, nomeArquivoRetorno, pastaRetorno, Tipo_Prefixo_Arquivo_NFE.dist_);

            //Salvar arquivos XML
            if (retDist.loteDistDFeInt == null) return;
            // Each document is decompressed again here independently of ProcessarRetorno, and all
            // of them go into a subfolder named after the reply file.
            foreach (leiauteretDistDFe_1_01.retDistDFeIntLoteDistDFeIntDocZip item in retDist.loteDistDFeInt.docZip)
            {
                //decodificação do gzip
                var gzip = item.Value;
                var gzipReturn = new XmlHelper().DecompressGzip(gzip);
                var enc = new UTF8Encoding();
                var result = enc.GetString(gzipReturn);

                var xmlParaSalvar = new XmlDocument();
                xmlParaSalvar.LoadXml(result);

                var caminho = pastaRetorno + @"\XMLS\" + nomeArquivoRetorno;
                // Files are named from the NSU and the schema name with dots turned into
                // underscores, e.g. NSU "000000000000123" and "resNFe_v1.01.xsd" give
                // "000000000000123_resNFe_v1_01_xsd".
                var protocolo = item.NSU + "_" + item.schema.Replace(".", "_");

                new XmlHelper().SalvarXML(xmlParaSalvar, protocolo, caminho, Tipo_Prefixo_Arquivo_NFE.dist_);
            }
        }

    }
}
