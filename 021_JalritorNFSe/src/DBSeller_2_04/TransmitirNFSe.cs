/*
 * Turns one CAD_NFSe record into a signed NFS-e 2.04 batch request, sends it and writes the
 * outcome back onto the same record. Transmitir_NFSe calls GerarLoteRpsEnvio, which builds the
 * object tree through the Gerar_* helpers. It then serializes that tree to a file, strips the XML
 * declaration and the xsd/xsi namespace text, signs the result, saves it and validates it against
 * the embedded schemas. It then transmits the batch, and ProcessaRetorno maps the reply onto the
 * record. The record is shared mutable state: NumeroRPS, NumeroLote, Situacao, SituacaoInfo,
 * NumeroProtocolo and DataRecebimento are all written here, and the status they leave decides
 * whether a follow-up ConsultaNFSe query runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

using Evvavex.Util;

using System.Xml.Serialization;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse;

namespace Jalritor.NFS_e.DBSeller_2_04
{
    /// <summary>
    /// Builds batches that each carry exactly one RPS: QuantidadeRps is fixed at 1 and ListaRps is
    /// a one-element array.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// The service configuration goes to the base class, and the inherited _servicoNfse is what
        /// Transmissao later receives.
        /// </summary>
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }

        /// <summary>
        /// Each call rewrites the batch file for this note. If the file is missing after
        /// serialization, the method returns without signing or sending.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // For example, NumeroNota 15 and CodEmpresas 3 give "nfse_lote_15_3.xml", so resending
            // the same note overwrites the earlier file because FileMode.Create truncates it.
            string nomeArquivoNFSe = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The folder and file name are joined with a literal backslash, so NFSe_Lote must not
            // already end with one.
            string nomeArquivoXML = path_Arquivos.NFSe_Lote + "\\" + nomeArquivoNFSe;

            EnviarLoteRpsEnvio enviarLoteRpsEnvio = GerarLoteRpsEnvio(nfse);

            XmlSerializer x = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            Stream s = new FileStream(nomeArquivoXML, FileMode.Create);
            StreamWriter sw = new StreamWriter(s, Encoding.UTF8);

            // The serializer writes straight to the FileStream, so the encoding comes from
            // XmlSerializer's own writer settings.
            x.Serialize(s, enviarLoteRpsEnvio);
            // Closing flushes the content and releases the file handle so that XmlDocument.Load
            // below can open the file.
            s.Close();

            if (File.Exists(nomeArquivoXML))
            {
                XmlDocument docXML = new XmlDocument();
                // Whitespace is kept exactly as loaded, so the text that gets signed and saved is
                // the same as the text held in memory.
                docXML.PreserveWhitespace = true;
                docXML.Load(nomeArquivoXML);

                // Each assignment reparses the whole document. The matches are exact text, so a
                // different quote style, spacing or attribute order makes a replacement silently
                // do nothing; the xsi pattern only matches when a space follows it.
                docXML.InnerXml = docXML.InnerXml.Replace(@"<?xml version=""1.0""?>", string.Empty);
                docXML.InnerXml = docXML.InnerXml.Replace(@"xmlns:xsd=""http://www.w3.org/2001/XMLSchema""", string.Empty);
                docXML.InnerXml = docXML.InnerXml.Replace(@"xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" ", string.Empty);

                //documento XML prestes a ser assinado
                TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

                // These are the element names handed to the signer together with the attribute
                // name "Id". Gerar_LoteRPS gives the declaration an Id of R<n> and Gerar_tcLoteRps
                // gives the batch an Id of L<n>.
                var tags = new List<string> { "InfDeclaracaoPrestacaoServico", "LoteRps" };

                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                docXML = assinarNFSe.Assinar(docXML, tags, "Id");

                // The signed document is saved before validation, so the file on disk holds the
                // signed version even when validation stops the send.
                docXML.Save(nomeArquivoXML);

                // Validation runs after signing, which lets the xmldsig schema in the list cover
                // the inserted signature elements.
                ValidarXML(docXML);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);                
                                                                                                               
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(docXML);
                // ProcessaRetorno sets Situacao and may already run its own consultation, which is
                // why the check below reads the status afterwards.
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                //consulta Lote
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // A batch-status query runs only when the reply was not rejected and no
                    // verification code has arrived yet, for example after a protocol-only reply
                    // or the "E92" waiting state.
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }

            }
        }


        /// <summary>
        /// The reply is assumed successful unless at least one error code element is present.
        /// Elements are found by their qualified name with the "ii" prefix, so a reply that uses
        /// another prefix, or none, yields no protocol, no date and no errors.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Special characters are cleaned out before LoadXml, which would otherwise throw on
            // malformed text.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(xmlRetorno);

            if (docXML.GetElementsByTagName("ii:Protocolo").Count > 0)
                nfse.NumeroProtocolo = docXML.GetElementsByTagName("ii:Protocolo")[0].InnerText;

            // Convert.ToDateTime parses with the current culture and throws FormatException on
            // text it cannot read.
            if (docXML.GetElementsByTagName("ii:DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(docXML.GetElementsByTagName("ii:DataRecebimento")[0].InnerText);

            //Recebe NFSe e atualiza no Can_nfse
            nfse.SituacaoInfo = "4 – Processado com Sucesso;";
            // This success status is the default, and it is overwritten below when error codes
            // exist.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //Caso tenha erro, lê e processa erro
            if (docXML.GetElementsByTagName("ii:Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                nfse.SituacaoInfo = "4 – Processado com Erro;" + Environment.NewLine;

                string cod = string.Empty;
                string msg = string.Empty;
                string corr = string.Empty;

                // The count is read once and the node list is queried again on each pass; every
                // entry is appended to SituacaoInfo.
                int items = docXML.GetElementsByTagName("ii:Codigo").Count;

                for (int i = 0; i < items; i++)
                {
                    // Codigo, Mensagem and Correcao are matched by position i. This assumes each
                    // error carries all three in the same order. When fewer Correcao elements
                    // exist than Codigo elements, the missing ones are left empty.
                    cod = docXML.GetElementsByTagName("ii:Codigo")[i].InnerText;
                    msg = docXML.GetElementsByTagName("ii:Mensagem")[i].InnerText;
                    corr = string.Empty;

                    if (docXML.GetElementsByTagName("ii:Correcao").Count > i)
                        corr = docXML.GetElementsByTagName("ii:Correcao")[i].InnerText;

                    // Entries after the first are separated by a newline, giving one line per
                    // error under the "Processado com Erro" header.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;

                    // For example, code "X1", message "M" and no correction produce "Erro:X1 |
                    // Mensagem: M | Correção: ".
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem: {1} | Correção: {2}", cod, msg, corr);
                }

                // Only cod from the last loop pass is checked, so these overrides fire only when
                // the special code is the last error listed. This override also discards the error
                // text built above.
                if (cod.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Both spellings of the code are accepted. The record is set back to success and
                // then consulted by RPS, which can fill in the missing note data.
                if (cod.Equals("E10") || cod.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }
        }

        /// <summary>
        /// Two schemas are supplied: the NFS-e schema bound to its namespace, and the signature
        /// schema with an empty namespace string. How that empty value is handled is up to
        /// XMLHelper.ValidarXML.
        /// </summary>
        private void ValidarXML(XmlDocument docXML)
        {
            //possíveis Schemas
            var xsds = new List<UtilNfse.XMLHelper.SchemaXSD>
            {
                new UtilNfse.XMLHelper.SchemaXSD{ NameSpace="http://www.abrasf.org.br/nfse.xsd", Xsd=Jalritor.NFS_e.DBSeller_2_04.Schemas.Rec_XSD.nfse_v2_04},
                new UtilNfse.XMLHelper.SchemaXSD{ NameSpace="", Xsd=Jalritor.NFS_e.DBSeller_2_04.Schemas.Rec_XSD.xmldsig_core_schema20020212},
            };

            Jalritor.NFS_e.UtilNfse.XMLHelper.ValidarXML(docXML, xsds);
        }

        /// <summary>
        /// The call order matters: Gerar_tcLoteRps creates LoteRps, which Gerar_LoteRPS then hangs
        /// ListaRps on. The later helpers attach their parts to infDps, so only the root object is
        /// returned and the helpers' own return values are ignored.
        /// </summary>
        private EnviarLoteRpsEnvio GerarLoteRpsEnvio(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();

            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);

            tcInfDeclaracaoPrestacaoServico infDps = Gerar_LoteRPS(loteRps, nfse);

            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);

            return enviarLoteRps;
        }

        /// <summary>
        /// Fills the batch header: its Id, version, number, provider identification and RPS count.
        /// </summary>
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            //DADOS QUE SERAM USADOS
            //CAD_NFSe
            /* * * * * * * * * * * * * * *
             * Id
             * NumeroLote
             * Emi_CPF_CNPJ
             * Emi_Inscricao_Municipal
             * QuantidadeNotas
             */

            int numSeq = ConversorHelper.Int(nfse.NumeroRPS);

            enviarLoteRps.LoteRps = new tcLoteRps();

            string numeroLote = nfse.NumeroLote;

            // The Id comes from nfse.NumeroLote, for example "57" gives "L57". A null NumeroLote
            // throws here.
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.versao = "2.04";
            nfse.NumeroLote = numeroLote.ToString();
            // The NumeroLote element holds the RPS number converted by ConversorHelper.Int, not
            // nfse.NumeroLote, so the Id and the batch number can differ.
            enviarLoteRps.LoteRps.NumeroLote = numSeq.ToString();

            //masc 12345678000199
            tcCpfCnpj item = new tcCpfCnpj();
            // The number is left-padded to 14 digits, for example "123456000199" becomes
            // "00123456000199". An 11-digit value is padded the same way and is still tagged as
            // Cnpj.
            item.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');

            item.ItemElementName = ItemChoiceType.Cnpj;
          

            enviarLoteRps.LoteRps.Prestador = new tcIdentificacaoPessoaEmpresa();
            enviarLoteRps.LoteRps.Prestador.CpfCnpj = item;
            enviarLoteRps.LoteRps.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            // This count must stay in step with the one-element ListaRps built in Gerar_LoteRPS.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Creates the single declaration inside the batch and fills its RPS identity, dates and
        /// tax-regime flags. It returns infDps for the other Gerar_* helpers.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_LoteRPS(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            //DADOS QUE SERAM USADOS
            //CAD_NFSe

            /* * * * * * * * * * * * * * *
            * Id
            * NumeroRPS
            * SerieRPS
            * TipoRps
            * Emi_CPF_Inscricao_Municipal
            * IncidenciaISSQN (já relacionado com o tomador, qual inscr municipal enviar: prestador/tomador)
            * Emi_NaturezaOperacao (equivalente a exigibilidade de ISS)
            * Emi_NaturezaOperacao (Justificativa)
            * Emi_OptanteSimplesNacional
            * IncentivoFiscal (sempre 2 não - tag não enviada no xml)
            * Status (sempre 1 normal - tag não enviada no xml)
            * 
            */

            int numSeq = ConversorHelper.Int(nfse.NumeroRPS);

            //tcDeclaracaoPrestacaoServico
            tcDeclaracaoPrestacaoServico DPS = new tcDeclaracaoPrestacaoServico();
            tcDeclaracaoPrestacaoServico[] ListaRps = new tcDeclaracaoPrestacaoServico[1];//Está Sendo Passado 1 Registro por Lote
            ListaRps[0] = DPS;

            loteRps.ListaRps = ListaRps;

            //tcInfDeclaracaoPrestacaoServico
            tcInfDeclaracaoPrestacaoServico infDps = DPS.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

            // For example, RPS number 42 gives "R42"; this Id is what the signer references
            // through the "Id" attribute.
            infDps.Id = string.Format("R{0}", numSeq.ToString());

            string serieRPS = nfse.SerieRPS;
            int tpRPS = 1;
            // A TipoRPS that does not parse falls back to 1. Convert.ToSByte below throws
            // OverflowException for values outside -128..127.
            tpRPS = int.TryParse(nfse.TipoRPS.ToString(), out tpRPS) ? tpRPS : 1;

            infDps.Rps = new tcInfRps();

            infDps.Rps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = numSeq.ToString(),
                Serie = serieRPS,
                Tipo = Convert.ToSByte(tpRPS)
            };
            // The record is written back with the same integer text that goes into the XML.
            nfse.NumeroRPS = numSeq.ToString();

            // The issue date is the moment of generation, not a date stored on the record;
            // Competencia below works the same way.
            infDps.Rps.DataEmissao = DateTime.Now;

            // An empty nature of operation stops generation here. Gerar_Servico also parses this
            // field as ExigibilidadeISS.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao)) throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int optanteSimplesNacional = 2;
            // A non-numeric value falls back to 2. Gerar_Servico compares the stored value with 1
            // when deciding whether to send Aliquota.
            optanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional) ? optanteSimplesNacional : 2;

            infDps.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);

            infDps.IncentivoFiscal = 2;

            infDps.Rps.Status = 1;

            int regimeTrib = 1;
            regimeTrib = int.TryParse(nfse.Emi_RegimeEspecialTributacao, out regimeTrib) ? regimeTrib : 1;

            infDps.Competencia = DateTime.Now;
            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));

            // With the Specified flag left false, XmlSerializer omits RegimeEspecialTributacao, so
            // a regime of 0 is never sent.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            return infDps;
        }

        /// <summary>
        /// Fills the service values and codes. Each optional amount is paired with its Specified
        /// flag, and XmlSerializer writes the element only when that flag is true.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //DADOS QUE SERAM USADOS
            //CAD_NFSe
            /* * * * * * * * * * * * * * *
             * Valor_Total_Servicos
             * Outras_Deducoes
             * PIS
             * Cofins
             * INSS
             * IRRF
             * ISSQN_Retido
             * ISSQN
             * Outras_Retencoes
             * ValorDeducoes
             * AliquotaISS
             * Desconto_Incondicional
             * Desconto_Condicional
             * Cod_Servico
             * 
             */

            //Serviço
            tcDadosServico servico = infDps.Servico = new tcDadosServico();

            //Valores
            tcValoresDeclaracaoServico valores = servico.Valores = new tcValoresDeclaracaoServico();

            //Calcular valores de serviço e dedução
            valores.ValorServicos = ConversorHelper.Round(nfse.Valor_Total_Servicos, 2);
            valores.ValorDeducoes = ConversorHelper.Decimal(nfse.Outras_Deducoes);
            // Deductions of zero or less are left out of the XML; the same rule applies to each
            // amount below.
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;

            //Calcular valor do PIS
            valores.ValorPis = nfse.PIS;
            valores.ValorPisSpecified = nfse.PIS > 0;

            //Calcular valor do Cofins
            valores.ValorCofins = nfse.Cofins;
            valores.ValorCofinsSpecified = nfse.Cofins > 0;

            //Calcular valor do INSS
            valores.ValorInss = ConversorHelper.Decimal(nfse.INSS);
            valores.ValorInssSpecified = nfse.INSS > 0;

            //Calcular valor do IR
            valores.ValorIr = nfse.IRRF;
            valores.ValorIrSpecified = nfse.IRRF > 0;

            //Calcular valor do CSLL
            valores.ValorCsll = ConversorHelper.Decimal(nfse.CSLL);
            valores.ValorCsllSpecified = nfse.CSLL > 0;

            //Calcular valor do ISS

            //Valores RETIDOS
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            //Valor do Imposto (R$)
            valores.ValorIss = ConversorHelper.Round(nfse.ISSQN, 2);
            // When ISS is withheld (IssRetido 1) ValorIss is omitted, and otherwise it is always
            // sent, even when it is zero.
            valores.ValorIssSpecified = servico.IssRetido == 1 ? false : true;


            //Outras retenções
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;

            // A non-positive rate becomes 0 rather than being rounded.
            valores.Aliquota = nfse.AliquotaISS > 0 ? ConversorHelper.Round(nfse.AliquotaISS, 2) : 0;

            // For incidence "D" the rate is sent only by Simples Nacional participants (value 1).
            // A null IncidenciaISSQN throws here.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                valores.AliquotaSpecified = false;
                if (infDps.OptanteSimplesNacional == 1) valores.AliquotaSpecified = true;
            }

            //Valor do Desconto
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;
            valores.DescontoCondicionado = 0;
            // The conditional discount is fixed at 0, so it is never emitted.
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0;

            // For example, Cod_Servico "14.01" becomes "Item1401". A name that is not a
            // tsItemListaServico member throws before Enum.Parse runs.
            string itemListaServico = string.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));

            if (!Enum.IsDefined(typeof(tsItemListaServico), itemListaServico))
                throw new Exception("Lista de serviço inválida!");

            servico.ItemListaServico = (tsItemListaServico)Enum.Parse(typeof(tsItemListaServico), itemListaServico);

            int cnae = 0;

            // CNAE is sent only when it parses as a positive integer; otherwise the element is
            // omitted.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = cnae;
                    servico.CodigoCnaeSpecified = true;

                }

            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // Incidence "D" uses the issuer's IBGE city code, and any other value uses the
            // incidence city; MunicipioIncidencia follows the same rule.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;


            int exigibilidadeISS = 1;
            // A nature of operation that is non-empty (checked in Gerar_LoteRPS) but not numeric
            // falls back to exigibility 1.
            exigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out exigibilidadeISS) ? exigibilidadeISS : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(exigibilidadeISS);


            return servico;
        }

        /// <summary>
        /// Repeats the provider identification from the batch header inside the declaration, with
        /// the same 14-digit padding and Cnpj tag.
        /// </summary>
        private tcIdentificacaoPessoaEmpresa Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Prestador
            tcIdentificacaoPessoaEmpresa prestador = infDps.Prestador = new tcIdentificacaoPessoaEmpresa();

            tcCpfCnpj cnpj = new tcCpfCnpj();
            cnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            cnpj.ItemElementName = ItemChoiceType.Cnpj;

            prestador.CpfCnpj = cnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        /// <summary>
        /// Builds the customer block from the Cli_* fields: identification, address and contact.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            string tomadorIdentificacao = nfse.Cli_CPF_CNPJ;
            // For "EX" customers a fixed 11-digit value replaces the document. It is still sent
            // only when Cli_CPF_CNPJ itself is non-empty.
            if (nfse.Cli_Estado == "EX") tomadorIdentificacao = "12345678911";

            /* * * * * * * * * * * * * * *
             * TOMADOR
             * * * * * * * * * * * * * * *
             * CPF_CNPJ
             * Cli_RazaoSocial
             * Cli_Inscricao_Estadual
             * Logradouro
             * Número
             * Complemento
             * Bairro
             * Cidade (codigo IBGE)
             * UF
             * CEP
             * telefone
             * email
            */

            //Tomador
            tcDadosTomador tomador = infDps.TomadorServico = new tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoPessoaEmpresa
                {
                    CpfCnpj = new tcCpfCnpj
                    {
                        ItemElementName = tomadorIdentificacao.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = tomadorIdentificacao
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            // The municipal registration is attached only when an identification block exists.
            if (!string.IsNullOrEmpty(nfse.Cli_Inscricao_Municipal) && tomador.IdentificacaoTomador != null)
            {
                tomador.IdentificacaoTomador.InscricaoMunicipal = nfse.Cli_Inscricao_Municipal;
            }

            //Tipo de Endereço
            tcEndereco end = new tcEndereco();
            end.Endereco = nfse.Cli_Logradouro;

            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
            {
                end.Numero = nfse.Cli_Numero;
            }
            else
            {
                // An empty street number is sent as "1".
                end.Numero = "1";
            }

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
            {
                end.Complemento = nfse.Cli_Complemento;
            }
            end.Bairro = nfse.Cli_Bairro;
            if (nfse.Cli_Estado == "EX")
                end.CodigoMunicipio = 99999;
            else
                end.CodigoMunicipio = nfse.Cli_Cod_Municipio;

            // Enum.IsDefined with a string is case-sensitive, so Cli_Estado must match a tsUf
            // member name exactly, otherwise this throws.
            if (!Enum.IsDefined(typeof(tsUf), nfse.Cli_Estado))
            {
                throw new Exception("Estado do cliente inválido!");
            }

            end.Uf = (tsUf)Enum.Parse(typeof(tsUf), nfse.Cli_Estado);
            end.Cep = nfse.Cli_CEP;
            end.Cep = nfse.Cli_CEP;
            end.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            tomador.Item = end;


            tcContato contato = new tcContato();

            List<string> contato_itens = new List<string>();

            string email = string.Empty;
            string telefone = string.Empty;

            // Parentheses, hyphens and underscores are stripped but spaces remain, for example
            // "(12) 3456-7890" becomes "12 34567890".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address of a semicolon-separated list is kept, for example
                // "a@x;b@y" gives "a@x".
                if (nfse.Cli_email.Contains(";"))
                {
                    var emails = nfse.Cli_email.Split(';');
                    email = emails[0];
                }
                else
                    email = nfse.Cli_email;
            }

            // ItemsElementName and Items are parallel arrays, so email must be added before
            // telephone; empty strings are still added.
            contato.ItemsElementName = new ItemsChoiceType[] { ItemsChoiceType.Email, ItemsChoiceType.Telefone };

            contato_itens.Add(email);
            contato_itens.Add(telefone);

            contato.Items = contato_itens.ToArray();


            return tomador;
        }

    }
}
