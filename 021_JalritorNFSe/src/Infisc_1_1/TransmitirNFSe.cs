/*
 * Builds, signs and sends a one-note service invoice batch, then records the server's verdict on
 * the note entity. Transmitir_NFSe asks GeraLote for an envioLote object graph, serializes it to a
 * file, reloads it as an XmlDocument, cleans and signs it, saves it again, and hands it to
 * Transmissao. ProcessaRetorno reads the reply and sets Situacao, NumeroProtocolo or SituacaoInfo
 * on the same CAD_NFSe. When no error was recorded and no verification code came back, a status
 * query follows. The Gerar_* helpers fill sections of infNFSe in turn, and some of them also write
 * back to the note (NumeroNFSe, SerieRPS, ItensNota).
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Infisc_1_1.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Infisc_1_1
{
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {
            ;
        }

        /// <summary>
        /// The lot file name repeats for the same note number and company, so a resend overwrites
        /// the earlier file.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            envioLote enviarLote = GeraLote(nfse);

            string arquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string xml = path_Arquivos.NFSe_Lote + "\\" + arquivo;

            XmlSerializer serial = new XmlSerializer(typeof(envioLote));

            Stream stream = new FileStream(xml, FileMode.Create);
            StreamWriter x = new StreamWriter(stream, Encoding.UTF8);
            serial.Serialize(stream, enviarLote);
            stream.Close();

            // The file is reloaded from disk instead of serialized in memory; everything after
            // this point depends on that write having succeeded.
            if (File.Exists(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(xml);

                // XmlSerializer declares the xsd and xsi namespaces on the root by default; both
                // declarations are stripped as text before signing.
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // ChildNodes[1] is taken as the root element because ChildNodes[0] is expected to
                // be the XML declaration that the serializer writes first.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                List<string> lista = new List<string> { "NFS-e" };
                AssinarNFSe assinarNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Only elements named "NFS-e" are passed for signing, and the signed document is
                // saved over the same file before it is sent.
                doc = assinarNfse.Assinar(doc, lista, "");

                doc.Save(xml);

                //Transmite o lote de RPS
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado, nfse);
                string retorno = transmissao.EnviarLoteRpsEnvio(doc);
                ProcessaRetorno(retorno, nfse, certificado);

                // The follow-up query runs when the reply did not set Inconformidade and left the
                // verification code empty, including a success with code "100".
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Finds the XML payload in the raw reply and copies its status into the note; a reply that
        /// has none of the known elements leaves the note unchanged.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            XmlDocument doc = new XmlDocument();
            XmlDocument xmlRet = new XmlDocument();

            xmlRet.LoadXml(xmlRetorno);

            // When a "return" element exists, its text holds escaped XML, which is unescaped and
            // parsed as the real payload.
            if (xmlRet.GetElementsByTagName("return").Count > 0)
            {
                string retornoXML = AjustaRetorno.SubstituiCaracteresEspeciaisHTML(xmlRet.GetElementsByTagName("return")[0].InnerText);
                doc.LoadXml(retornoXML);

            }
            else if (nfse.Emi_Cod_MunicipioIBGE == 4318002 && xmlRetorno.Contains("enviarLoteNotasResponse"))
            {
                xmlRetorno = AjustaRetorno.SubstituiCaracteresEspeciaisHTML(xmlRetorno);
                xmlRetorno = xmlRetorno.Replace("<?xml version=\"1.0\" encoding=\"UTF-8\"?>", "");
                XmlDocument jsonDoc = XMLHelper.CarregarXmlMemoria(xmlRetorno, false);

                string retornoXML = jsonDoc.GetElementsByTagName("enviarLoteNotasResponse")[0].InnerXml;
                doc.LoadXml(retornoXML);
            }

            // If neither branch above matched, doc is still empty and every lookup below finds
            // zero elements, so nothing is changed.
            if (doc.GetElementsByTagName("sit").Count > 0)
            {
                // Only "100" counts as success; then cLote becomes the protocol number, while any
                // other code stores the "mot" text as the reason.
                if (doc.GetElementsByTagName("sit")[0].InnerText == "100")
                {
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    nfse.NumeroProtocolo = doc.GetElementsByTagName("cLote")[0].InnerText;
                }
                else
                {
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    nfse.SituacaoInfo = doc.GetElementsByTagName("mot")[0].InnerText;
                }
            }
            else
            {
                // Without "sit", a "detail" element marks a fault; a spring-ws:ValidationError
                // message is preferred over the whole detail text.
                if (doc.GetElementsByTagName("detail").Count > 0)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                    if (doc.GetElementsByTagName("spring-ws:ValidationError").Count > 0)
                        nfse.SituacaoInfo = doc.GetElementsByTagName("spring-ws:ValidationError")[0].InnerText;
                    else
                        nfse.SituacaoInfo = doc.GetElementsByTagName("detail")[0].InnerText;
                }
            }
        }

        #region Gera RPS XML

        /// <summary>
        /// Call order matters only in that Gerar_NFSe must run first, since it creates the single
        /// infNFSe that the other helpers fill.
        /// </summary>
        public envioLote GeraLote(CAD_NFSe nfse)
        {
            envioLote enviarLote = new envioLote();

            infNFSe infNFSe = Gerar_NFSe(enviarLote, nfse);
            Gerar_Id(infNFSe, nfse);
            Gerar_Prestador(infNFSe, nfse);
            Gerar_Tomador(infNFSe, nfse);
            Gerar_Servicos(infNFSe, nfse);
            Gerar_DadosObra(infNFSe, nfse);
            Gerar_Total(infNFSe, nfse);

            infNFSe.versao = "1.1";
            // Same rule as serv.localTributacao: incidence "D" uses the issuer's municipality
            // code, and any other value uses the incidence city code.
            infNFSe.infAdicLT = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE.ToString() : nfse.CodCidadeIBGEIncidenciaISSQN.ToString();

            return enviarLote;
        }

        /// <summary>
        /// dhTrans uses local time in "yyyy-MM-dd HH:mm:ss" format, and the lot always holds
        /// exactly one NFS-e.
        /// </summary>
        private infNFSe Gerar_NFSe(envioLote enviarLote, CAD_NFSe nfse)
        {
            enviarLote.CNPJ = nfse.Emi_CPF_CNPJ;
            enviarLote.dhTrans = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
            enviarLote.versao = "1.0";

            enviarLote.NFSe = new NFSe[1]; enviarLote.NFSe[0] = new NFSe();
            return enviarLote.NFSe[0].infNFSe = new infNFSe();
        }

        private void Gerar_Id(infNFSe inf, CAD_NFSe nfse)
        {
            // dEmi keeps only the date and hEmi only the hour and minute, both from the local
            // clock at build time.
            Id id = inf.Id = new Id();
            id.mod = "98";

            // For municipality 4304606 the series is cleared on the note itself, so the id and the
            // access key below both use an empty series.
            if (nfse.Emi_Cod_MunicipioIBGE == 4304606)
                nfse.SerieRPS = string.Empty;

            id.serie = nfse.SerieRPS.ToUpper();
            id.nNFSe = nfse.NumeroNota;
            id.dEmi = DateTime.Now.Date;
            id.hEmi = DateTime.Now.ToString("HH:mm");
            id.tpNF = "1";

            // Prefix for the check-digit routine, which expects exactly 18 characters; for
            // example, a 2-digit state code, a 14-digit CNPJ and "98" make 18, and any other
            // length yields an empty cNFSe.
            string chaveAcessoCompleta = string.Format("{0}{1}{2}", nfse.Emi_Cod_EstadoIBGE, nfse.Emi_CPF_CNPJ, "98");
            string serie = string.IsNullOrEmpty(nfse.SerieRPS) ? "000" : nfse.SerieRPS;

            string cNfse = GerarChaveCompleta(chaveAcessoCompleta, nfse.NumeroNota);
            // Key = prefix + series right-padded to 3 with '0' + note number left-padded to 9 +
            // 9-digit check value, e.g. series "a" gives "A00", empty gives "000", and note 123
            // gives "000000123".
            chaveAcessoCompleta = string.Format("{0}{1}{2}{3}", chaveAcessoCompleta, serie.PadRight(3, '0').ToUpper(), nfse.NumeroNota.ToString().PadLeft(9, '0'), cNfse);

            id.cNFSe = cNfse;
            id.refNF = chaveAcessoCompleta;

            // The composed key is written back to the note, so callers see it as the NFS-e number.
            nfse.NumeroNFSe = chaveAcessoCompleta;

            id.tpEmis = "N";
            id.ambienteEmi = nfse.tipopAmbiente.ToString();
            id.formaEmi = "2";
            id.empreitadaGlobal = "2";
        }

        private void Gerar_Prestador(infNFSe inf, CAD_NFSe nfse)
        {
            prest prest = inf.prest = new prest();
            prest.CNPJ = nfse.Emi_CPF_CNPJ;
            // These entity texts are removed, not decoded, so "&amp;" disappears from names and
            // addresses.
            prest.xNome = nfse.Emi_RazaoSocial.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            prest.IM = nfse.Emi_Inscricao_Municipal;

            end end = new end();
            end.xLgr = nfse.Emi_Logradouro.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            end.nro = nfse.Emi_Numero;
            end.xCpl = nfse.Emi_Complemento.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            end.xBairro = nfse.Emi_Bairro.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            end.cMun = nfse.Emi_Cod_MunicipioIBGE.ToString();
            end.xMun = nfse.Emi_Municipio.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            end.UF = nfse.Emi_Estado;
            end.CEP = TextoHelper.SomenteNumeros(nfse.Emi_CEP);
            end.cPais = "01058";
            end.xPais = "Brasil";
            prest.end = end;

            // regimeTrib is "3" only when the Simples Nacional flag is exactly "2"; every other
            // value, null included, gives "1".
            if (nfse.Emi_OptanteSimplesNacional == "2")
            {
                prest.regimeTrib = "3";
            }
            else
            {
                prest.regimeTrib = "1";
            }
        }

        private void Gerar_Tomador(infNFSe inf, CAD_NFSe nfse)
        {
            TomS tomads = inf.TomS = new TomS();

            tomads.Item = nfse.Cli_CPF_CNPJ;
            // Length counts every character, so the document must be digits only: 14 digits
            // selects CNPJ and 11 selects CPF, but punctuation could push a CPF over 11.
            tomads.ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.CNPJ
                                                                    : ItemChoiceType.CPF;
            tomads.xNome = nfse.Cli_RazaoSocial.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");

            ender ender = new ender();
            ender.xLgr = nfse.Cli_Logradouro.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            ender.xBairro = nfse.Cli_Bairro.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            ender.cMun = nfse.Cli_Cod_Municipio.ToString();
            ender.xMun = nfse.Cli_Municipio.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
            ender.UF = nfse.Cli_Estado;
            ender.cPais = "01058";
            ender.xPais = "Brasil";
            // Unlike the issuer's CEP, the client's CEP is passed as stored, without being reduced
            // to digits.
            ender.CEP = nfse.Cli_CEP;
            tomads.ender = ender;

            tomads.IM = nfse.Cli_Inscricao_Municipal;
            tomads.fone = TextoHelper.SomenteNumeros(nfse.Cli_Telefone);
        }

        private void Gerar_Servicos(infNFSe inf, CAD_NFSe nfse)
        {
            if (string.IsNullOrWhiteSpace(nfse.Cod_TributacaoMunicipio))
                throw new NFSeCustomException("Código da Tributação Municipal não informado.");

            // The service list code must have no dot, e.g. "0107" passes and "01.07" throws before
            // any XML is built.
            if (nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formato inválido. Exemplo: 0000");

            #region
            // For municipality 4305108 several items collapse into the first one: its description
            // is rebuilt from all items, note totals replace its values, ISS is summed, quantity
            // is 1, and the note's item list is replaced.
            if (nfse.Emi_Cod_MunicipioIBGE == 4305108)
            {
                if (nfse.ItensNota.Count > 1)
                {
                    CAD_NFSeItem item = nfse.ItensNota.FirstOrDefault();
                    item.DescricaoItem = MontarDescricaoProdutosHelper.MontaDescricao(nfse, true);
                    item.ValorUnitario = nfse.Valor_Total_Servicos;
                    item.ValorDesconto = nfse.Valor_Total_Desconto;
                    item.ValorServico = nfse.Valor_Total_Servicos;
                    item.ValorIssqn = nfse.ItensNota.Sum(s => s.ValorIssqn);
                    item.Quantidade = 1;

                    nfse.ItensNota = new List<CAD_NFSeItem> { item };
                }
            }
            #endregion

            int contador = 1;
            // The array is sized after the collapse above, so for 4305108 it has one slot; nItem
            // counts from 1, while the slot index is contador - 1.
            inf.det = new det[nfse.ItensNota.Count];

            foreach (CAD_NFSeItem item in nfse.ItensNota)
            {
                det det = new det();
                det.nItem = contador.ToString();

                serv serv = det.serv = new serv();
                serv.cServ = nfse.Cod_TributacaoMunicipio;
                serv.cLCServ = nfse.Cod_Servico;
                serv.xServ = item.DescricaoItem.Replace("&#39;", "").Replace("&amp;", "").Replace("&quot;", "");
                serv.localTributacao = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE.ToString() : nfse.CodCidadeIBGEIncidenciaISSQN.ToString();
                serv.localVerifResServ = "1";
                serv.uTrib = "UN";
                serv.qTrib = ConversorHelper.Round(item.Quantidade, 4);
                serv.vUnit = ConversorHelper.DecimalABNT(item.ValorUnitario);
                serv.vDesc = ConversorHelper.DecimalABNT(item.ValorDesconto);
                serv.vServ = ConversorHelper.DecimalABNT(item.ValorServico);

                // The service value sent is net of the item discount, e.g. 100.00 with 10.00 off
                // gives 90.00.
                if (serv.vDesc > 0)
                    serv.vServ -= serv.vDesc;


                // Withholdings are note-level totals, so each item repeats the same values.
                serv.vRetINSS = ConversorHelper.DecimalABNT(nfse.INSS);
                serv.vRetIR = ConversorHelper.DecimalABNT(nfse.IRRF);
                serv.vRetCOFINS = ConversorHelper.DecimalABNT(nfse.Cofins);
                serv.vRetCSLL = ConversorHelper.DecimalABNT(nfse.CSLL);
                serv.vRetPISPASEP = ConversorHelper.DecimalABNT(nfse.PIS);

                // Retained ISS fills the ISSST block from the item, leaving the normal ISS fields
                // unset; otherwise they are filled only when the Simples Nacional flag is "2", and
                // zeroed for any other value.
                if (nfse.ISSQN_Retido > 0)
                {
                    ISSST issqRetido = det.ISSST = new ISSST();
                    issqRetido.vRedBCST = 0;
                    issqRetido.vBCST = ConversorHelper.DecimalABNT(item.ValorServico);
                    issqRetido.pISSST = ConversorHelper.DecimalABNT(nfse.AliquotaISS);
                    issqRetido.vISSST = ConversorHelper.DecimalABNT(item.ValorIssqn);
                }
                else
                {
                    if (nfse.Emi_OptanteSimplesNacional == "2")
                    {
                        serv.vBCISS = ConversorHelper.DecimalABNT(item.ValorServico);
                        serv.pISS = ConversorHelper.DecimalABNT(nfse.AliquotaISS);
                        serv.vISS = ConversorHelper.DecimalABNT(item.ValorIssqn);
                    }
                    else
                    {
                        serv.vBCISS = 0;
                        serv.pISS = 0;
                        serv.vISS = 0;
                    }
                }

                inf.det[contador - 1] = det;
                contador++;
            }
        }

        private void Gerar_Total(infNFSe inf, CAD_NFSe nfse)
        {
            // Both vServ and vtNF get services minus discount, e.g. 1000.00 - 50.00 = 950.00,
            // while vtLiq takes the note's own net value.
            decimal valorTotalNota = ConversorHelper.DecimalABNT(nfse.Valor_Total_Servicos) - ConversorHelper.DecimalABNT(nfse.Valor_Total_Desconto);

            total total = inf.total = new total();
            total.vServ = valorTotalNota;
            total.vDesc = ConversorHelper.DecimalABNT(nfse.Valor_Total_Desconto);
            total.vtNF = valorTotalNota;
            total.vtLiq = ConversorHelper.DecimalABNT(nfse.Valor_Total_Liquido);

            ISS issqn = total.ISS = new ISS();

            // Mirrors the per-item ISS choice but uses note totals: retained ISS fills the ST
            // fields, and regular ISS is reported only when the Simples Nacional flag is "2".
            if (nfse.ISSQN_Retido > 0)
            {
                issqn.vBCSTISS = ConversorHelper.DecimalABNT(nfse.Valor_Total_Servicos);
                issqn.vSTISS = ConversorHelper.DecimalABNT(nfse.ISSQN_Retido);
            }
            else
            {
                if (nfse.Emi_OptanteSimplesNacional == "2")
                {
                    issqn.vBCISS = ConversorHelper.DecimalABNT(nfse.Valor_Total_Servicos);
                    issqn.vISS = ConversorHelper.DecimalABNT(nfse.ISSQN);
                }
                else
                {
                    issqn.vBCISS = 0;
                    issqn.vISS = 0;
                }
            }

            // The Ret block is created only if at least one withholding is positive; otherwise the
            // reference stays null and the serializer writes no element.
            if (ConversorHelper.DecimalABNT(nfse.INSS) > 0 || ConversorHelper.DecimalABNT(nfse.PIS) > 0 ||
                ConversorHelper.DecimalABNT(nfse.Cofins) > 0 || ConversorHelper.DecimalABNT(nfse.CSLL) > 0 ||
                ConversorHelper.DecimalABNT(nfse.IRRF) > 0)
            {
                Ret ret = total.Ret = new Ret();
                ret.vRetINSS = ConversorHelper.DecimalABNT(nfse.INSS);
                ret.vRetPISPASEP = ConversorHelper.DecimalABNT(nfse.PIS);
                ret.vRetCOFINS = ConversorHelper.DecimalABNT(nfse.Cofins);
                ret.vRetCSLL = ConversorHelper.DecimalABNT(nfse.CSLL);
                ret.vRetIR = ConversorHelper.DecimalABNT(nfse.IRRF);
            }
        }

        /// <summary>
        /// Adds construction-site data only when EnderecoObra is set; incidence "D" uses the
        /// issuer's city and a fixed country, and any other value uses the incidence location
        /// fields.
        /// </summary>
        private void Gerar_DadosObra(infNFSe inf, CAD_NFSe nfse)
        {

            if (!string.IsNullOrEmpty(nfse.EnderecoObra))
            {
                dadosDaObra obra = inf.dadosDaObra = new dadosDaObra();

                if (nfse.IncidenciaISSQN.ToUpper() == "D")
                {
                    obra.xLogObra = nfse.EnderecoObra;
                    obra.cCidadeObra = nfse.Emi_Cod_MunicipioIBGE.ToString();
                    obra.xCidadeObra = nfse.Emi_Municipio;
                    obra.xUfObra = nfse.Emi_Estado;
                    obra.cPaisObra = "1058";
                    obra.xPaisObra = "BRASIL";
                }
                else
                {
                    obra.xLogObra = nfse.EnderecoObra;
                    obra.cCidadeObra = nfse.CodCidadeIBGEIncidenciaISSQN.ToString();
                    obra.xCidadeObra = nfse.MunicipioIncidenciaISSQN;
                    obra.xUfObra = nfse.EstadoIncidenciaISSQN.ToString();
                    obra.cPaisObra = nfse.CodPaisIBGEIncidenciaISSQN.ToString();
                    obra.xPaisObra = nfse.NomePaisIncidenciaISSQN;
                }
            }
        }

        /// <summary>
        /// Check value by weighted modulo 11: digits are read right to left with weights 2 to 9
        /// repeating, products are summed, and a remainder of 0 or 1 gives 1, any other gives 11
        /// minus it; e.g. a sum of 123 leaves 2, giving 9 and "000000009".
        /// </summary>
        private static string GerarChaveCompleta(string chaveSemDV, string numeroNota)
        {
            if (chaveSemDV.Length != 18)
                return string.Empty;

            int mult = 0, resto = 0;
            int[] numerosDiasDvii = { 2, 3, 4, 5, 6, 7, 8, 9 };
            int somadvii = 0;

            // The note number is appended after the length check, so it adds digits to the sum
            // without affecting the 18-character test.
            chaveSemDV += numeroNota;
            for (int i = chaveSemDV.Length - 1; i >= 0; i--)
            {
                // Each character must be a digit; a letter in the prefix or note number makes
                // Convert.ToInt16 throw a FormatException.
                int n = Convert.ToInt16(chaveSemDV[i].ToString());
                int badc = numerosDiasDvii[mult];
                resto = n * badc;
                mult++;
                if (mult == numerosDiasDvii.Length)
                    mult = 0;

                somadvii += resto;
            }

            int resultado = 0;

            int dvii = somadvii % 11;

            if (dvii == 0 || dvii == 1)
                resultado = 1;
            else
                resultado = 11 - dvii;

            if(resultado==0)
                resultado = 1;

            return resultado.ToString().PadLeft(9, '0');
        }

        #endregion
    }
}
