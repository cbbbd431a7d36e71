/*
 * Queries the CT-e distribution web service for the documents of one CNPJ and gathers the results
 * into a DownloadDocFiscais object. BuscarDocumentos builds the distDFeInt request, wraps it in
 * the SOAP envelope, sends it with the certificate and passes the response to ProcessarRetorno.
 * ProcessarRetorno unzips each returned document. It turns a CT-e or CT-e OS whose tomador matches
 * the CNPJ into a list item and a saved XML file, and it records the keys from certain events as
 * cancelled. When more NSUs remain, it sets DocFiscais.NSU and calls BuscarDocumentos again, so
 * every page adds to the same DocFiscais lists.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.UtilCTe;
using Jalritor.CT_e.Schemas.leiauteDistDFe_1_01;
using RetDistDFe = Jalritor.CT_e.Schemas.leiauteretDistDFe_1_01;
using ProcCTe = Jalritor.CT_e.Schemas.leiauteProcCTe_v3_00;
using ProcCTeOS = Jalritor.CT_e.Schemas.leiauteProcCTeOS_v3_00;

namespace Jalritor.CT_e
{
    public class DownloadDFe
    {
        /// <summary>
        /// Base path passed to Patch_Arquivos to find the folder where downloaded documents are
        /// saved.
        /// </summary>
        string _CaminhoVirtual = string.Empty;

        public DownloadDFe(string CaminhoVirtual = "")
        {
            _CaminhoVirtual = CaminhoVirtual;
        }
        /// <summary>
        /// Errors are not thrown to the caller: any exception from building, sending or processing
        /// ends up in DocFiscais.Motivo as "Erro:" plus its message. Callers must check Motivo and
        /// cStat. Each recursive page call has its own catch, so an error on a later page keeps the
        /// items gathered from earlier pages.
        /// </summary>
        public void BuscarDocumentos(DownloadDocFiscais DocFiscais, X509Certificate2 certificado)
        {
            try
            {
                string URLService = WebServiceURL_4_00.DefineURLDownloadDFe(DocFiscais);

                XmlDocument xmlGerado = new XmlDocument();
                xmlGerado = this.GeraXML(DocFiscais);

                // CriarEnvelope returns a new envelope document, and it also strips the first
                // child of xmlGerado.
                xmlGerado = CriarEnvelope(xmlGerado, DocFiscais.CodUF.ToString());

                Transmissao transmissao = new Transmissao();
                XmlDocument xmlRetorno = transmissao.TransmitirCTE(xmlGerado, certificado, URLService);
                ProcessarRetorno(DocFiscais, xmlRetorno, certificado);
            }
            catch (Exception e)
            {
                DocFiscais.Motivo = "Erro:" + e.Message;
            }
        }
        /// <summary>
        /// Ambiente and CodUF become enum members by name, e.g. Ambiente 2 becomes "Item2" and
        /// resolves to the TAmb member of that name. The values must therefore match existing
        /// member names.
        /// </summary>
        XmlDocument GeraXML(DownloadDocFiscais DocFiscais)
        {
            distDFeInt distInt = new distDFeInt();

            distInt.versao = TVerDistDFe.Item100;
            string Ambiente = string.Format("Item{0}", DocFiscais.Ambiente);
            distInt.tpAmb = EnumHelper.RetornaEnum<TAmb>(Ambiente);
            string CodUF = string.Format("Item{0}", DocFiscais.CodUF);
            distInt.cUFAutor = EnumHelper.RetornaEnum<TCodUfIBGE>(CodUF);

            distInt.ItemElementName = ItemChoiceType.CNPJ;
            // The CNPJ is left-padded to 14 characters, e.g. 1234567000189 becomes
            // "01234567000189". This restores leading zeros that a numeric CNPJ loses.
            distInt.Item = DocFiscais.CNPJ.ToString().PadLeft(14, '0');

            // NSUUnico chooses the request form: consNSU asks for the document with exactly that
            // NSU, and distNSU sends it as ultNSU. Both pad it to 15 characters, e.g. "42" becomes
            // "000000000000042".
            if (DocFiscais.NSUUnico)
            {
                distDFeIntConsNSU _consNSU = new distDFeIntConsNSU();

                _consNSU.NSU = DocFiscais.NSU.PadLeft(15, '0');
                distInt.Item1 = _consNSU;
            }
            else
            {
                distDFeIntDistNSU _distNSU = new distDFeIntDistNSU();

                _distNSU.ultNSU = DocFiscais.NSU.PadLeft(15, '0');
                distInt.Item1 = _distNSU;
            }

            return Serializacao.Serializar(distInt, "http://www.portalfiscal.inf.br/cte");
        }
        /// <summary>
        /// Loads a new copy of the download SOAP template and puts the request inside cteDadosMsg.
        /// Before copying, it removes the request's first child, which in serializer output is the
        /// XML declaration and cannot sit inside another element. This changes the caller's
        /// document. If the template has no cteDadosMsg, the envelope is returned without the
        /// request.
        /// </summary>
        XmlDocument CriarEnvelope(XmlDocument xml, string codUF)
        {
            if (SOAP_Envelopes.SOAP_DownloadDFe.Count() <= 0)
                throw new Exception("O envelope SOAP de download do CTe não foi localizado.");

            XmlDocument soapEnvelopeXml = new XmlDocument();
            soapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_DownloadDFe);

            if (soapEnvelopeXml.GetElementsByTagName("cteDadosMsg").Count > 0)
            {
                XmlNode eDadosMsg = soapEnvelopeXml.GetElementsByTagName("cteDadosMsg")[0];
                xml.RemoveChild(xml.FirstChild);
                eDadosMsg.InnerXml = xml.InnerXml;
            }

            return soapEnvelopeXml;
        }
        /// <summary>
        /// Deserializes the inner XML of the first cteDistDFeInteresseResult element. cStat is
        /// copied to DocFiscais. Only cStat "138" leads to document processing; any other value is
        /// reported in Motivo as "cStat - xMotivo".
        /// </summary>
        public void ProcessarRetorno(DownloadDocFiscais DocFiscais, XmlDocument xmlRetorno, X509Certificate2 certificado)
        {
            RetDistDFe.retDistDFeInt retorno = new RetDistDFe.retDistDFeInt();

            if (xmlRetorno.GetElementsByTagName("cteDistDFeInteresseResult").Count > 0)
            {
                XmlNodeList _nodeCTe = xmlRetorno.GetElementsByTagName("cteDistDFeInteresseResult");
                retorno = Serializacao.XMLParaClasse<RetDistDFe.retDistDFeInt>(_nodeCTe[0].InnerXml);
            }

            if (retorno == null)
                throw new Exception("Erro ao Processar Retorno.");

            DocFiscais.cStat = retorno.cStat;

            if (!retorno.cStat.Equals("138"))
            {
                DocFiscais.Motivo = string.Format("{0} - {1}", retorno.cStat, retorno.xMotivo);
            }
            else
            {
                UTF8Encoding encoding = new UTF8Encoding();

                // In a paged run each page overwrites these two values, so after the last page
                // they hold that page's NSUs.
                DocFiscais.UltimoNSURegistrado = retorno.maxNSU;
                DocFiscais.UltimoNSUConsulta = retorno.ultNSU;

                // XmlHelper gunzips each docZip value, and the bytes are decoded as UTF-8 into one
                // XML document. The root tags decide how it is handled, and other kinds are
                // skipped. Because the cteProc check comes first, a document holding both proc
                // tags is read as a CT-e.
                foreach (RetDistDFe.retDistDFeIntLoteDistDFeIntDocZip item in retorno.loteDistDFeInt.docZip)
                {
                    XmlHelper xmlHelper = new XmlHelper();
                    var byteArr = xmlHelper.DecompressGzip(item.Value);
                    var xmlFolha = encoding.GetString(byteArr);

                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(xmlFolha);

                    if (doc.GetElementsByTagName("cteProc").Count > 0 || doc.GetElementsByTagName("cteOSProc").Count > 0)
                    {
                        var informacoes = new InformacoesCTe();

                        if (doc.GetElementsByTagName("cteProc").Count > 0)
                        {
                            informacoes = ProcessarRetornoCTe(xmlFolha, doc);
                        }
                        else if (doc.GetElementsByTagName("cteOSProc").Count > 0)
                        {
                            informacoes = ProcessarRetornoCTeOS(xmlFolha);
                        }

                        // Only documents whose tomador CNPJ equals the queried CNPJ, padded as in
                        // GeraXML, are kept. A CT-e whose toma value matched no case has a null
                        // CNPJTomador and is skipped.
                        if (informacoes.CNPJTomador == DocFiscais.CNPJ.ToString().PadLeft(14, '0'))
                        {
                            // Deduplicates by access key against all of ListaItens, including
                            // items from earlier pages, so each key is added and saved once.
                            int nXml = DocFiscais.ListaItens
                                .Where(i => i.ChaveCTeId == informacoes.ChaveCTeId)
                                .Count();

                            if (nXml == 0)
                            {
                                // Chaves is null for a CT-e without infCTeNorm and for every CT-e
                                // OS, so an empty list is stored in those cases.
                                DocFiscais.ListaItens.Add(new DownloadDocFiscaisItens()
                                {
                                    NSU = item.NSU,
                                    ChaveCTeId = informacoes.ChaveCTeId,
                                    NumeroCTe = informacoes.NumeroCTe,
                                    DataHoraEmissao = informacoes.DataHoraEmissao,
                                    Emit_CNPJCPF = informacoes.Emit_CNPJCPF,
                                    Emit_NomeRazaoSocial = informacoes.Emit_NomeRazaoSocial,
                                    Rem_NomeRazaoSocial = informacoes.Rem_NomeRazaoSocial,
                                    Dest_NomeRazaoSocial = informacoes.Dest_NomeRazaoSocial,
                                    ValorPrestacao = informacoes.ValorPrestacao,
                                    Emit_UF = informacoes.Emit_UF,
                                    Chaves = informacoes.Chaves ?? new List<string>()
                                });

                                XmlDocument xmlDoc = new XmlDocument();
                                xmlDoc.LoadXml(xmlFolha);
                                // The folder is CTes_Destinados resolved from _CaminhoVirtual plus
                                // a trailing backslash. The file is named from the access key with
                                // the dist_ prefix.
                                string _loc = string.Format(@"{0}\", new Patch_Arquivos(default(DateTime?), _CaminhoVirtual).CTes_Destinados);
                                new XmlHelper().SalvarXML(xmlDoc, informacoes.ChaveCTeId, _loc, Tipo_Prefixo_Arquivo_CTE.dist_);
                            }
                        }
                    }
                    else if (doc.GetElementsByTagName("procEventoCTe").Count > 0)
                    {
                        // Index 1 takes the second tpEvento and chCTe elements in document order.
                        // With fewer than two, the indexer yields null and InnerText throws, which
                        // ends the whole call in BuscarDocumentos's catch. Only tpEvento 110111 or
                        // 240131 adds a key, and keys are added without a duplicate check.
                        var tpEvento = doc.GetElementsByTagName("tpEvento")[1].InnerText;

                        if (tpEvento.Equals("110111") || tpEvento.Equals("240131"))
                        {
                            DocFiscais.ListaCTesCancelados.Add(doc.GetElementsByTagName("chCTe")[1].InnerText);
                        }
                    }
                }

                // Paging: while the ultNSU returned differs from maxNSU as strings, the query
                // repeats from ultNSU by recursing through BuscarDocumentos. For example, ultNSU
                // "000000000000050" with maxNSU "000000000000120" sends another request.
                // Single-NSU mode never repeats.
                if (retorno.ultNSU != retorno.maxNSU && !DocFiscais.NSUUnico)
                {
                    DocFiscais.NSU = retorno.ultNSU;
                    BuscarDocumentos(DocFiscais, certificado);
                }
            }
        }
        /// <summary>
        /// Fields read from one CT-e or CT-e OS: CNPJTomador filters the document, and the rest is
        /// copied into a DownloadDocFiscaisItens.
        /// </summary>
        public class InformacoesCTe
        {
            public string CNPJTomador;
            public string NSU;
            public string ChaveCTeId;
            public int NumeroCTe;
            public DateTime DataHoraEmissao;
            public string Emit_CNPJCPF;
            public string Emit_NomeRazaoSocial;
            public string Rem_NomeRazaoSocial;
            public string Dest_NomeRazaoSocial;
            public decimal ValorPrestacao;
            public string Emit_UF { get; set; }
            public List<string> Chaves { get; set; }
        }
        /// <summary>
        /// The tomador indicator comes from the first toma element in xmlDoc. A toma element must
        /// exist, because the indexer result is used directly.
        /// </summary>
        private InformacoesCTe ProcessarRetornoCTe(string nodeCTe, XmlDocument xmlDoc)
        {
            var informacoes = new InformacoesCTe();

            var tmToma = string.Empty;

            if (!string.IsNullOrEmpty(xmlDoc.GetElementsByTagName("toma")[0].InnerXml))
            {
                tmToma = xmlDoc.GetElementsByTagName("toma")[0].InnerXml;
            }

            ProcCTe.cteProc cpocProc = new ProcCTe.cteProc();
            cpocProc = Serializacao.XMLParaClasse<ProcCTe.cteProc>(nodeCTe);


            // Dropping the Id's first three characters leaves the key, so a 47-character Id gives
            // 44 characters.
            informacoes.ChaveCTeId = cpocProc.CTe.infCte.Id.ToString().Substring(3);
            informacoes.NumeroCTe = ConversorHelper.Int(cpocProc.CTe.infCte.ide.nCT);
            informacoes.DataHoraEmissao = ConversorHelper.Date(cpocProc.CTe.infCte.ide.dhEmi);
            informacoes.Emit_CNPJCPF = cpocProc.CTe.infCte.emit.CNPJ;
            informacoes.Emit_NomeRazaoSocial = cpocProc.CTe.infCte.emit.xNome;
            informacoes.Rem_NomeRazaoSocial = cpocProc.CTe.infCte.rem != null ? cpocProc.CTe.infCte.rem.xNome : "";
            informacoes.Dest_NomeRazaoSocial = cpocProc.CTe.infCte.dest != null ? cpocProc.CTe.infCte.dest.xNome : "";
            informacoes.ValorPrestacao = ConversorHelper.Decimal_SeparadorPonto(cpocProc.CTe.infCte.vPrest.vTPrest);
            informacoes.Emit_UF = cpocProc.CTe.infCte.emit.enderEmit.UF.ToString();
            // Chaves is created only when infCTeNorm exists, and it holds each infNFe chave.
            // Otherwise it stays null.
            if (cpocProc.CTe.infCte.infCTeNorm != null)
            {
                informacoes.Chaves = new List<string>();
                if (cpocProc.CTe.infCte.infCTeNorm.infDoc.infNFe != null)
                    informacoes.Chaves.AddRange(cpocProc.CTe.infCte.infCTeNorm.infDoc.infNFe.Select(x => x.chave).ToList());
            }

            // The toma value picks the tomador party: 0 rem, 1 exped, 2 receb, 3 dest. CNPJTomador
            // takes that party's Item, and the typed objects only carry that value. Any other
            // value, including empty, leaves CNPJTomador null.
            switch (tmToma)
            {
                case "0":
                    var toma0 = new ProcCTe.TCTeInfCteRem();
                    toma0.ItemElementName = ProcCTe.ItemChoiceType1.CNPJ;
                    toma0.Item = cpocProc.CTe.infCte.rem.Item;
                    informacoes.CNPJTomador = toma0.Item;
                    break;
                case "1":
                    var toma1 = new ProcCTe.TCTeInfCteExped();
                    toma1.ItemElementName = ProcCTe.ItemChoiceType2.CNPJ;
                    toma1.Item = cpocProc.CTe.infCte.exped.Item;
                    informacoes.CNPJTomador = toma1.Item;
                    break;
                case "2":
                    var toma2 = new ProcCTe.TCTeInfCteReceb();
                    toma2.ItemElementName = ProcCTe.ItemChoiceType3.CNPJ;
                    toma2.Item = cpocProc.CTe.infCte.receb.Item;
                    informacoes.CNPJTomador = toma2.Item;
                    break;
                case "3":
                    var toma3 = new ProcCTe.TCTeInfCteDest();
                    toma3.ItemElementName = ProcCTe.ItemChoiceType4.CNPJ;
                    toma3.Item = cpocProc.CTe.infCte.dest.Item;
                    informacoes.CNPJTomador = toma3.Item;
                    break;
                case "4":
                    // For value 4, when a toma04 or toma4 element exists, CNPJTomador becomes the
                    // first CNPJ element anywhere in the document. With neither element it stays
                    // null.
                    if (xmlDoc.GetElementsByTagName("toma04")[0] != null)
                    {
                        informacoes.CNPJTomador = xmlDoc.GetElementsByTagName("CNPJ")[0].InnerText;
                    }
                    else
                    {
                        if (xmlDoc.GetElementsByTagName("toma4")[0] != null)
                            informacoes.CNPJTomador = xmlDoc.GetElementsByTagName("CNPJ")[0].InnerText;
                    }
                    break;
            }

            return informacoes;
        }
        /// <summary>
        /// A CT-e OS has the tomador directly in infCte.toma, so no indicator switch is needed. The
        /// rem and dest names are empty, and Chaves stays null.
        /// </summary>
        private InformacoesCTe ProcessarRetornoCTeOS(string nodeCTe)
        {
            ProcCTeOS.cteOSProc cpocProc = new ProcCTeOS.cteOSProc();
            cpocProc = Serializacao.XMLParaClasse<ProcCTeOS.cteOSProc>(nodeCTe);

            var informacoes = new InformacoesCTe();
            informacoes.CNPJTomador = cpocProc.CTeOS.infCte.toma.Item;
            informacoes.ChaveCTeId = cpocProc.CTeOS.infCte.Id.ToString().Substring(3);
            informacoes.NumeroCTe = ConversorHelper.Int(cpocProc.CTeOS.infCte.ide.nCT);
            informacoes.DataHoraEmissao = ConversorHelper.Date(cpocProc.CTeOS.infCte.ide.dhEmi);
            informacoes.Emit_CNPJCPF = cpocProc.CTeOS.infCte.emit.CNPJ;
            informacoes.Emit_NomeRazaoSocial = cpocProc.CTeOS.infCte.emit.xNome;
            informacoes.Rem_NomeRazaoSocial = "";
            informacoes.Dest_NomeRazaoSocial = "";
            informacoes.ValorPrestacao = ConversorHelper.Decimal_SeparadorPonto(cpocProc.CTeOS.infCte.vPrest.vTPrest);
            informacoes.Emit_UF = cpocProc.CTeOS.infCte.emit.enderEmit.UF.ToString();

            return informacoes;
        }
    }
}
