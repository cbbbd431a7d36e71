/*
 * Builds a lot holding one RPS from a CAD_NFSe record, signs it, sends it to the municipal web
 * service and records the reply. Transmitir_NFSe calls GeraLote, which validates the note and then
 * fills the header, lot, RPS, items, deductions and RPS hash, in that order. The serialized XML is
 * saved in the NFSe_Lote folder. Its namespaces are rewritten, special characters are removed and
 * the Lote element is signed before Transmissao sends it. ProcessaRetorno stores the returned lot
 * number in NumeroProtocolo, which the later lot situation query reads, and sets Situacao.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Helpers;
using Jalritor.NFS_e.IssDigital_1_0.Serializacao.EnvioLoteRPS;
using Jalritor.Util;

namespace Jalritor.NFS_e.IssDigital_1_0
{
    internal class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ReqEnvioLoteRPS loteRps = GeraLote(nfse);

            // Serializa o lote e salva na pasta de envio do lote, e após envio do lote o mesmo deve ser arquivado.
            string filename = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The file is named from the note number and company code, e.g. nfse_lote_15_3.xml.
            // Unlike the lot query, this file is kept after sending.
            var path = path_Arquivos.NFSe_Lote + "\\" + filename;

            XmlSerializer serializer = new XmlSerializer(typeof(ReqEnvioLoteRPS));
            System.IO.Stream fs = new System.IO.FileStream(path, System.IO.FileMode.Create);
            System.IO.StreamWriter sw = new System.IO.StreamWriter(fs, System.Text.Encoding.UTF8);

            serializer.Serialize(fs, loteRps);
            fs.Close();

            // Assina, remove dados e localicações especiais, envia
            if (System.IO.File.Exists(path))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(path);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                // This is the same namespace rewrite as the lot query, here with schemaLocation
                // pointing at ReqEnvioLoteRPS.xsd. ChildNodes[1] is the root element because an
                // XML declaration comes first.
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\" xmlns:tipos=\"http://localhost:8080/WsNFe2/tp\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"http://localhost:8080/WsNFe2/lote http://localhost:8080/WsNFe2/xsd/ReqEnvioLoteRPS.xsd\"");

                // Remover os caracteres especiais no XML
                CaracteresEspeciais caracteresEspeciais = new CaracteresEspeciais();
                caracteresEspeciais.RemoverCaracteresEspeciais(doc.ChildNodes[1].ChildNodes);

                // Assina
                List<string> xmlTags = new List<string>() { "Lote" };

                // Only the Lote element is signed, referenced through its Id attribute (L plus the
                // shortened lot number). Text cleanup runs before signing because changing signed
                // content afterwards would invalidate the signature.
                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                doc = assinarNFSe.Assinar(doc, xmlTags, "Id");
                doc.Save(path);

                // Envia o lote
                Transmissao transmiteNotaFiscal = new Transmissao(_servicoNfse, certificado);
                string retornoTransmissao = transmiteNotaFiscal.EnviarLoteRpsEnvio(doc);
                ProcessaRetorno(retornoTransmissao, nfse, certificado);

                // This query also runs after a reply with no Codigo, where ProcessaRetorno marks
                // success without fetching the note.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // Consulta o lote para saber o status
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }

        }

        /// <summary>
        /// Unlike the lot query, this method does not clear SituacaoInfo, so error lines are
        /// appended to whatever it already held. A reply with no Codigo sets Processado_Com_Sucesso
        /// and leaves SituacaoInfo unchanged.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            // Valida se retornou NumeroLote
            if (doc.GetElementsByTagName("NumeroLote").Count > 0)
                nfse.NumeroProtocolo = doc.GetElementsByTagName("NumeroLote")[0].InnerText;

            // Convert.ToDateTime parses with the current culture, so the reply's date text must be
            // in a format that culture accepts, or the call throws.
            if (doc.GetElementsByTagName("DataEnvioLote").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(doc.GetElementsByTagName("DataEnvioLote")[0].InnerText);

            // se retornou a tag codigo é um que erro na lote
            // Caso tenha processado com sucesso retorna a situação 4

            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                // The 203 check after the loop looks only at the last code read. Codes 100 then
                // 203 end as Aguardando; codes 203 then 100 stay Inconformidade.
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string retcodigo = string.Empty;
                string retdescricao = string.Empty;
                int qtdErros = doc.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qtdErros; i++)
                {
                    retcodigo = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    retdescricao = doc.GetElementsByTagName("Descricao")[i].InnerText;
                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1}", retcodigo, retdescricao);

                    //Nota autorizada.
                    if (retcodigo.Equals("218"))
                    {
                        // Code 218 replaces the lines gathered so far with the success text and
                        // fetches the note by RPS. Later iterations still append their lines to
                        // that text.
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        // Consultar nota
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }

                // RPS já processado // A existência de NFS-e interligada com a RPS informada.
                if (retcodigo.Equals("203"))
                {
                    // Aguarda e tenta consultar novamente mais tarde
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                }
            }
            else
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;


        }
        /// <summary>
        /// Order matters here. ValidaNota runs first, so missing TOM codes raise a readable
        /// NFSeCustomException before they are converted. GeraAssinatura runs last because it reads
        /// the Tributacao and TipoRecolhimento values already set on the RPS.
        /// </summary>
        private ReqEnvioLoteRPS GeraLote(CAD_NFSe nfse)
        {
            ValidaNota(nfse);

            ReqEnvioLoteRPS enviarLoteRps = new ReqEnvioLoteRPS();

            GeraCabecalho(enviarLoteRps, nfse);
            tpLote loteRps = GeraLote(enviarLoteRps, nfse);
            tpRPS rps = GeraListaRps(loteRps, nfse);
            GeraListaItens(rps, nfse);
            GeraDeducoes(rps, nfse);
            GeraAssinatura(rps, nfse);
            return enviarLoteRps;
        }

        /// <summary>
        /// The series check ignores case, so "nf" passes. An IncidenciaISSQN of F requires the
        /// incidence city's TOM code, which GeraListaRps uses for MunicipioPrestacao.
        /// </summary>
        private void ValidaNota(CAD_NFSe nfse)
        {
            if (nfse.SerieRPS.ToUpper() != "NF")
                throw new NFSeCustomException("Série da NFSe diferente de [NF]. Para emitir a NFSe será necessário cadastrar a série NF (Comercial - Notas - Numerações).");
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            if (string.IsNullOrEmpty(nfse.Emi_CodigoTOM))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o código TOM no cadastro cidade da empresa emissora da NFSe.");
            if (string.IsNullOrEmpty(nfse.Cli_CodigoTOM))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o código TOM no cadastro cidade do cliente.");
            if (nfse.IncidenciaISSQN.ToUpper() == "F" && string.IsNullOrEmpty(nfse.CodigoTOMMunicipioIncidenciaISSQN))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o código TOM no cadastro cidade de incidência do serviço.");
        }
        /// <summary>
        /// Totals are rounded to two decimals. QtdRPS is fixed at 1, and the period start and end
        /// both equal the emission date, matching the single RPS that GeraListaRps builds.
        /// </summary>
        private void GeraCabecalho(ReqEnvioLoteRPS envioLoteRPS, CAD_NFSe nfse)
        {
            ReqEnvioLoteRPSCabecalho cabecalho = envioLoteRPS.Cabecalho = new ReqEnvioLoteRPSCabecalho();

            cabecalho.CodCidade = System.Convert.ToUInt16(nfse.Emi_CodigoTOM);
            cabecalho.CPFCNPJRemetente = nfse.Emi_CPF_CNPJ;
            cabecalho.RazaoSocialRemetente = nfse.Emi_RazaoSocial;
            cabecalho.transacao = true;
            cabecalho.dtInicio = nfse.DataEmissao;
            cabecalho.dtFim = nfse.DataEmissao;
            cabecalho.QtdRPS = "1";

            cabecalho.ValorTotalServicos = System.Math.Round(nfse.Valor_Total_Servicos, 2);
            cabecalho.ValorTotalDeducoes = System.Math.Round(nfse.Outras_Deducoes, 2);
        }

        /// <summary>
        /// Drops characters 2 to 7 of the stored lot number, so 1234567890 becomes 12 + 90 = 1290.
        /// The result is written back to nfse.NumeroLote. The input needs at least 8 characters, or
        /// Substring throws.
        /// </summary>
        private tpLote GeraLote(ReqEnvioLoteRPS enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.Lote = new tpLote();

            string NumeroLote = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);
            nfse.NumeroLote = NumeroLote.ToString();
            enviarLoteRps.Lote.Id = string.Format("L{0}", NumeroLote.ToString());
            return enviarLoteRps.Lote;
        }

        /// <summary>
        /// NumeroRPS is converted once and used for both the Id (e.g. R45) and the NumeroRPS field.
        /// </summary>
        private tpRPS GeraListaRps(tpLote loteRps, CAD_NFSe nfse)
        {
            int numeroRPS = ConversorHelper.RetornaInt(nfse.NumeroRPS);

            loteRps.RPS = new tpRPS[1];
            tpRPS rps = new tpRPS();
            loteRps.RPS[0] = rps;
            rps.Id = string.Format("R{0}", numeroRPS.ToString());
            // Registration and activity codes are left-padded with zeros to nine digits, so 1234
            // becomes 000001234. Texts are cut to fixed lengths by TextoHelper.Substring.
            rps.InscricaoMunicipalPrestador = nfse.Emi_Inscricao_Municipal.PadLeft(9, '0');
            rps.RazaoSocialPrestador = TextoHelper.Substring(nfse.Emi_RazaoSocial, 0, 120);
            rps.NumeroRPS = numeroRPS;
            rps.DataEmissaoRPS = nfse.DataEmissao;
            tpSituacaoRPS tpSituacaoRPS = tpSituacaoRPS.N;
            rps.SituacaoRPS = tpSituacaoRPS;
            rps.SeriePrestacao = 99; // Sempre 99
            // The client's municipal registration is sent only when the client and provider share
            // the same municipality code. Otherwise nine zeros are sent.
            if (nfse.Cli_Cod_Municipio == nfse.Emi_Cod_MunicipioIBGE)
                rps.InscricaoMunicipalTomador = nfse.Cli_Inscricao_Municipal.PadLeft(9, '0');
            else
                rps.InscricaoMunicipalTomador = "000000000";

            rps.CPFCNPJTomador = nfse.Cli_CPF_CNPJ;
            rps.RazaoSocialTomador = TextoHelper.Substring(nfse.Cli_RazaoSocial, 0, 120);
            rps.TipoLogradouroTomador = "-";
            rps.LogradouroTomador = TextoHelper.Substring(nfse.Cli_Logradouro, 0, 50);
            rps.NumeroEnderecoTomador = nfse.Cli_Numero;
            rps.ComplementoEnderecoTomador = TextoHelper.Substring(nfse.Cli_Complemento, 0, 30);
            rps.TipoBairroTomador = "-";
            rps.BairroTomador = TextoHelper.Substring(nfse.Cli_Bairro, 0, 30);
            rps.CidadeTomador = System.Convert.ToUInt16(nfse.Cli_CodigoTOM);
            rps.CidadeTomadorDescricao = TextoHelper.Substring(nfse.Cli_Municipio, 0, 50);
            rps.CEPTomador = Jalritor.Util.ConversorHelper.Int(nfse.Cli_CEP);

            // Only the first address of a semicolon-separated list is sent: "first;second" gives
            // "first".
            if (!string.IsNullOrEmpty(nfse.Cli_email) && nfse.Cli_email.Contains(";"))
            {
                string[] temail = nfse.Cli_email.Split(new char[] { ';' });
                rps.EmailTomador = temail[0];
            }
            else
                rps.EmailTomador = nfse.Cli_email;

            rps.CodigoAtividade = nfse.Cod_TributacaoMunicipio.PadLeft(9, '0');
            rps.AliquotaAtividade = nfse.AliquotaISS;

            // Any retained ISSQN makes the collection type R; otherwise it is A. GeraAssinatura
            // derives its S/N flag from this choice.
            if (nfse.ISSQN_Retido > 0)
                rps.TipoRecolhimento = tpTipoRecolhimento.R;
            else
                rps.TipoRecolhimento = tpTipoRecolhimento.A;

            // An IncidenciaISSQN of D takes the provider's TOM code and city name. Any other value
            // takes the incidence city's code and name. The name is then cut to 30 characters.
            rps.MunicipioPrestacao = nfse.IncidenciaISSQN.ToUpper() == "D" ? System.Convert.ToUInt16(nfse.Emi_CodigoTOM) : System.Convert.ToUInt16(nfse.CodigoTOMMunicipioIncidenciaISSQN);
            rps.MunicipioPrestacaoDescricao = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Municipio : nfse.MunicipioIncidenciaISSQN;
            rps.MunicipioPrestacaoDescricao = TextoHelper.Substring(rps.MunicipioPrestacaoDescricao, 0, 30);

            // With no deductions, ISSQN above zero gives A and zero ISSQN gives C. Any positive
            // deduction gives B, whatever the ISSQN. If no case matches, for example negative
            // deductions, Operacao keeps its default.
            if (nfse.Outras_Deducoes == 0 && nfse.ISSQN > 0)
                rps.Operacao = tpOperacao.A;
            else if (nfse.Outras_Deducoes == 0 && nfse.ISSQN == 0)
                rps.Operacao = tpOperacao.C;
            else if (nfse.Outras_Deducoes > 0)
                rps.Operacao = tpOperacao.B;

            // EnumHelper maps Emi_NaturezaOperacao text to a tpTributacao member. The member's
            // name also goes into the hash input.
            rps.Tributacao = EnumHelper.RetornaEnum<tpTributacao>(nfse.Emi_NaturezaOperacao);

            // Retenção da Receita Federal
            rps.AliquotaPIS = nfse.AliquotaPIS;
            rps.ValorPIS = Math.Round(nfse.PIS, 2);
            rps.AliquotaCOFINS = nfse.AliquotaCofins;
            rps.ValorCOFINS = Math.Round(nfse.Cofins, 2);
            rps.AliquotaINSS = nfse.AliquotaINSS;
            rps.ValorINSS = Math.Round(nfse.INSS, 2);
            rps.AliquotaIR = nfse.AliquotaIRRF;
            rps.ValorIR = Math.Round(nfse.IRRF, 2);
            rps.AliquotaCSLL = nfse.AliquotaCSLL;
            rps.ValorCSLL = Math.Round(nfse.CSLL, 2);

            rps.DescricaoRPS = nfse.MensagemAdicional;

            rps.DDDPrestador = "000";
            rps.TelefonePrestador = "00000000";
            rps.DDDTomador = "000";
            rps.TelefoneTomador = "00000000";

            return rps;
        }

        /// <summary>
        /// Builds one tpItens per note item, in enumeration order. Every item gets the same
        /// Tributavel flag, taken from the note-level ISSQN. ValorTotal uses the unrounded unit
        /// price, so 3 × 1.004 gives 3.01 even though the unit price sent is 1.00.
        /// </summary>
        private void GeraListaItens(tpRPS rps, CAD_NFSe nfse)
        {
            rps.Itens = new tpItens[nfse.ItensNota.Count()];

            int num = 0;
            foreach (CAD_NFSeItem item in nfse.ItensNota)
            {
                tpItens itemNotaFiscal = new tpItens();

                itemNotaFiscal.DiscriminacaoServico = TextoHelper.Substring(item.DescricaoItem, 0, 200);
                itemNotaFiscal.Quantidade = item.Quantidade;
                itemNotaFiscal.ValorUnitario = System.Math.Round(item.ValorUnitario, 2);
                itemNotaFiscal.ValorTotal = System.Math.Round(item.Quantidade * item.ValorUnitario, 2);

                if (nfse.ISSQN > 0)
                    itemNotaFiscal.Tributavel = tpItemTributavel.S;
                else
                    itemNotaFiscal.Tributavel = tpItemTributavel.N;

                rps.Itens[num] = itemNotaFiscal;
                num++;
            }
        }

        /// <summary>
        /// A positive Outras_Deducoes becomes a single value-based deduction of the rounded amount.
        /// Otherwise Deducoes stays unset.
        /// </summary>
        private void GeraDeducoes(tpRPS rps, CAD_NFSe nfse)
        {
            if (nfse.Outras_Deducoes > 0)
            {
                rps.Deducoes = new tpDeducoes[1];
                tpDeducoes deducaoNotaFiscal = new tpDeducoes();
                deducaoNotaFiscal.DeducaoPor = tpDeducaoPor.Valor;
                deducaoNotaFiscal.TipoDeducao = tpTipoDeducao.DespesascomMercadorias;
                deducaoNotaFiscal.PercentualDeduzir = 0;
                deducaoNotaFiscal.ValorDeduzir = System.Math.Round(nfse.Outras_Deducoes, 2);
                rps.Deducoes[0] = deducaoNotaFiscal;
            }
        }

        /// <summary>
        /// Builds a fixed-width string and stores its SHA-1 as the RPS signature. For example,
        /// registration 12345 becomes 00000012345 and RPS 45 becomes 000000000045. The net value
        /// 1234.5 is formatted as 1234.50 with the invariant culture, the dot is dropped to give
        /// 123450, and the result is padded to 15 digits.
        /// </summary>
        private void GeraAssinatura(tpRPS rps, CAD_NFSe nfse)
        {
            string OptanteSimplesNacional;
            if (rps.TipoRecolhimento == tpTipoRecolhimento.A)
                OptanteSimplesNacional = "N";
            else
                OptanteSimplesNacional = "S";

            string sAssinatura = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}{10}",
                  nfse.Emi_Inscricao_Municipal.PadLeft(11, '0')
                , "NF   "
                , nfse.NumeroRPS.PadLeft(12, '0')
                , nfse.DataEmissao.ToString("yyyyMMdd")
                , rps.Tributacao.ToString().PadRight(2, ' ')
                , "N"
                , OptanteSimplesNacional
                , Math.Round(nfse.Valor_Total_Liquido, 2).ToString("F2", CultureInfo.InvariantCulture).Replace(".", "").PadLeft(15, '0')
                , Math.Round(nfse.Outras_Deducoes, 2).ToString("F2", CultureInfo.InvariantCulture).Replace(".", "").PadLeft(15, '0')
                , nfse.Cod_TributacaoMunicipio.PadLeft(10, '0')
                , nfse.Cli_CPF_CNPJ.PadLeft(14, '0'));

            SHA1 sha1 = new SHA1CryptoServiceProvider();
            // ASCII encoding turns any non-ASCII character into a question mark before hashing.
            // The digest is written as 40 lowercase hex characters.
            byte[] sha1in = ASCIIEncoding.ASCII.GetBytes(sAssinatura);
            byte[] sha1out = sha1.ComputeHash(sha1in);
            string SHA1Hash = string.Concat(sha1out.Select(b => b.ToString("x2")));

            rps.Assinatura = SHA1Hash;
        }


    }
}
