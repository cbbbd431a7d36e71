/*
 * Builds an ABRASF 2.04 EnviarLoteRps request for one service invoice record, writes it to disk,
 * signs and validates it, sends it and records the reply on that same record. Transmitir_NFSe
 * drives the flow. EnviarLoteRpsEnvio assembles the object graph through the Gerar_ helpers, and
 * each helper attaches its part to the object it is given. The serialized file is cleaned, signed,
 * saved again, validated against the embedded schemas and transmitted, and ProcessaRetorno then
 * maps the reply onto the CAD_NFSe. That record is shared state throughout: the helpers read it
 * and also write NumeroLote and NumeroRPS back to it.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssNet_2_04.Serializacao.servico_nfse;
using Jalritor.NFS_e.IssNet_2_04.Schemas;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssNet_2_04
{
    /// <summary>
    /// Handles one RPS per call; the service description passed to the constructor is kept by the
    /// base class as _servicoNfse and reaches Transmissao when the request is sent.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {
        }

        /// <summary>
        /// The lot file name comes from the note number and company code, e.g. note 150 of company
        /// 3 gives nfse_lote_150_3.xml under the NFSe_Lote folder; FileMode.Create overwrites an
        /// earlier file of the same name.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            string arquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoEnvio = path_Arquivos.NFSe_Lote + "\\" + arquivo;


            EnviarLoteRpsEnvio EnviarLoteRpsEnvio = this.EnviarLoteRpsEnvio(nfse);
            XmlSerializer serializer = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            Stream stream = new FileStream(arquivoEnvio, FileMode.Create);
            StreamWriter fluxo = new StreamWriter(stream, System.Text.Encoding.UTF8);
            // The serializer writes straight to the file stream, which is closed before the file
            // is reloaded below so the document sees the complete content.
            serializer.Serialize(stream, EnviarLoteRpsEnvio);
            stream.Close();

            // When the file is absent nothing is signed or sent and the nfse record keeps its
            // previous state.
            if (System.IO.File.Exists(arquivoEnvio))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = true;
                doc.Load(arquivoEnvio);
                // Assigning InnerXml reparses the text after each Replace, dropping the XML
                // declaration and the xsd/xsi namespace declarations the serializer emits; the xsi
                // pattern includes its trailing space and matches only in that form.
                doc.InnerXml = doc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", string.Empty);

                // Character substitution runs over the children of the document's second top-level
                // node, so what precedes the request root decides which nodes are treated.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
                List<string> tagsParaAssinar = new List<string>() { "InfDeclaracaoPrestacaoServico", "LoteRps" };
                AssinarNFSe _assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Both elements are located by their Id attribute: the declaration carries "R"
                // plus the RPS number and the lot carries "L" plus the lot number, as set by
                // Gerar_LoteRPS and Gerar_tcLoteRps.
                doc = _assinar.Assinar(doc, tagsParaAssinar, "Id");

                // Saving after signing keeps the file on disk identical to the document that is
                // validated and transmitted.
                doc.Save(arquivoEnvio);


                // Validation follows signing, so the Signature elements added by AssinarNFSe are
                // checked against the xmldsig schema as well.
                ValidarXML(doc);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.RecepcionarLoteRps(doc);
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // ProcessaRetorno does not set Codigo_Verificacao, so any reply without errors
                // leads to a lot status query here unless the record already held a code; after an
                // E10/E010 reply this query follows the one ProcessaRetorno already made.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    //Esperando aprovação pela prefeitura
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Looks up tags by name anywhere in the reply, whatever their namespace; the status is set
        /// to success first and changed only when at least one Codigo element is present.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument docRetorno = new XmlDocument();
            docRetorno.LoadXml(xmlRetorno);

            if (docRetorno.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = docRetorno.GetElementsByTagName("Protocolo")[0].InnerText;

            if (docRetorno.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(docRetorno.GetElementsByTagName("DataRecebimento")[0].InnerText);

            nfse.SituacaoInfo = string.Format("4 – Processado com Sucesso;");
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (docRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string erro = string.Empty;
                string message = string.Empty;
                string correcoes = string.Empty;
                int numeroErros = docRetorno.GetElementsByTagName("Codigo").Count;

                // Codigo, Mensagem and Correcao are paired by position; a Mensagem is needed for
                // every Codigo, while a missing Correcao leaves that part empty, e.g. two codes
                // with one Correcao give an empty Correção on the second entry.
                for (int i = 0; i < numeroErros; i++)
                {
                    erro = docRetorno.GetElementsByTagName("Codigo")[i].InnerText;
                    message = docRetorno.GetElementsByTagName("Mensagem")[i].InnerText;

                    correcoes = string.Empty;
                    if (docRetorno.GetElementsByTagName("Correcao").Count > i)
                        correcoes = docRetorno.GetElementsByTagName("Correcao")[i].InnerText;

                    // Entries after the first are separated by a line break, so each error appears
                    // on its own line.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, message, correcoes);
                }


                //E92	Para esta operação, o Tipo do RPS deve ser 1 - RPS.
                if (erro.Equals("E92") || erro.Equals("E178"))
                {
                    // After the loop erro holds only the last Codigo, so these overrides look at
                    // the final reported error; E92 or E178 turns the rejection into Aguardando
                    // and replaces the whole error text.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 is treated as success, and the NFSe is then queried by its RPS to
                // pick up the issued note.
                if (erro.Equals("E10") || erro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

        }
        /// <summary>
        /// Two schemas are registered: the ABRASF 2.04 schema under its namespace and the xmldsig
        /// core schema under an empty namespace key.
        /// </summary>
        private void ValidarXML(XmlDocument docXML)
        {
            //*****************************************
            //Validar xml antes de enviar
            //*****************************************
            List<XMLHelper.SchemaXSD> listaValidatorXSD = new List<XMLHelper.SchemaXSD>();
            listaValidatorXSD.Add(new XMLHelper.SchemaXSD() { NameSpace = "http://www.abrasf.org.br/nfse.xsd", Xsd = Rec_XSD.nfse_v2_04 });
            listaValidatorXSD.Add(new XMLHelper.SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.xmldsig_core_schema20020212 });
            XMLHelper.ValidarXML(docXML, listaValidatorXSD);
        }
        /// <summary>
        /// Call order matters: the lot must exist before Gerar_LoteRPS adds the declaration, and
        /// the service, provider and taker helpers all attach to that declaration, so their return
        /// values are not needed here.
        /// </summary>
        private EnviarLoteRpsEnvio EnviarLoteRpsEnvio(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            tcInfDeclaracaoPrestacaoServico infDelc = Gerar_LoteRPS(loteRps, nfse);
            tcDadosServico tcDadosServicoRPS = Gerar_Servico(infDelc, nfse);
            tcIdentificacaoPessoaEmpresa tcPrestador = Gerar_Prestador(infDelc, nfse);
            tcDadosTomador tcTomador = Gerar_Tomador(infDelc, nfse);
            return enviarLoteRps;
        }

        #region Serialização

        /// <summary>
        /// Fills the lot header; the Id gets "L" plus nfse.NumeroLote, e.g. "57" gives "L57", while
        /// the NumeroLote element carries the converted RPS number.
        /// </summary>
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            int numeroRps = ConversorHelper.Int(nfse.NumeroRPS);

            enviarLoteRps.LoteRps = new tcLoteRps();
            //O atributo id identifica o lote a ser recepcionado.
            string numeroLote = nfse.NumeroLote;

            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.versao = "2.04";

            //Necessário para geraçãoo do numero da NFSe
            nfse.NumeroLote = numeroLote.ToString();

            enviarLoteRps.LoteRps.NumeroLote = numeroRps.ToString();

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            // The document is left-padded to 14 characters and always tagged as Cnpj, e.g.
            // "1234567000190" becomes "01234567000190".
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;

            enviarLoteRps.LoteRps.Prestador = new tcIdentificacaoPessoaEmpresa();
            enviarLoteRps.LoteRps.Prestador.CpfCnpj = tcCpfCnpj;
            enviarLoteRps.LoteRps.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            // One RPS per lot, matching the single-element ListaRps built in Gerar_LoteRPS.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }
        /// <summary>
        /// Builds the single declaration in the lot; the RPS number passes through
        /// ConversorHelper.Int and back to text, so the Id, the IdentificacaoRps number and the
        /// value written back to nfse.NumeroRPS all use that converted form.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_LoteRPS(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            int numeroRps = ConversorHelper.Int(nfse.NumeroRPS);

            tcDeclaracaoPrestacaoServico[] ListaRps;
            loteRps.ListaRps = ListaRps = new tcDeclaracaoPrestacaoServico[1];

            tcDeclaracaoPrestacaoServico rps = new tcDeclaracaoPrestacaoServico();
            ListaRps[0] = rps;

            tcInfDeclaracaoPrestacaoServico tcInfRps = rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            tcInfRps.Id = string.Format("R{0}", numeroRps.ToString());

            string serieRps = nfse.SerieRPS;
            int tipoRps = 1;
            // A TipoRPS whose text is not an integer falls back to 1; Convert.ToSByte throws
            // OverflowException for values outside -128 to 127, which also holds for the other
            // sbyte fields.
            tipoRps = int.TryParse(nfse.TipoRPS.ToString(), out tipoRps) ? tipoRps : 1; //Para tratar o caso onde retorna o campo vazio;

            tcInfRps.Rps = new Serializacao.servico_nfse.tcInfRps();
            tcInfRps.Rps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRps.ToString(),
                Serie = serieRps,
                Tipo = Convert.ToSByte(tipoRps)
            };

            nfse.NumeroRPS = numeroRps.ToString();


            // Emission date and competence both use the local clock at build time, not a date
            // stored on the record.
            tcInfRps.Rps.DataEmissao = DateTime.Now;
            // A natureza de operação is required because Gerar_Servico later derives
            // ExigibilidadeISS from it.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int enumOptate = 2;
            // A non-numeric OptanteSimplesNacional defaults to 2; Gerar_Servico reads this value
            // when it decides whether to send the rate.
            enumOptate = int.TryParse(nfse.Emi_OptanteSimplesNacional, out enumOptate) ? enumOptate : 2; //Para tratar o caso onde retorna o campo vazio
            tcInfRps.OptanteSimplesNacional = Convert.ToSByte(enumOptate);
            tcInfRps.IncentivoFiscal = 2;
            tcInfRps.Rps.Status = 1;

            int enumRegimeEspecialTributacao = 1;
            enumRegimeEspecialTributacao = int.TryParse(nfse.Emi_RegimeEspecialTributacao, out enumRegimeEspecialTributacao) ? enumRegimeEspecialTributacao : 1;
            tcInfRps.Competencia = DateTime.Now;
            tcInfRps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));

            // RegimeEspecialTributacao is emitted only when its value is positive, so an empty or
            // "0" field leaves the element out.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                tcInfRps.RegimeEspecialTributacaoSpecified = true;

            return tcInfRps;
        }
        /// <summary>
        /// Fills the service block; deductions, PIS, COFINS, INSS, CSLL and both discounts are
        /// emitted even when zero, while IR and other withholdings appear only when positive.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosServico tcDadosServicoRPS = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico tcValoresRPS = tcDadosServicoRPS.Valores = new tcValoresDeclaracaoServico();

            tcValoresNfse tcValoresNFSe = new tcValoresNfse();
            tcValoresRPS.ValorServicos = ConversorHelper.Round(nfse.Valor_Total_Servicos, 2);
            tcValoresRPS.ValorDeducoes = nfse.Outras_Deducoes;
            tcValoresRPS.ValorDeducoesSpecified = true;
            tcValoresRPS.ValorPis = nfse.PIS;
            tcValoresRPS.ValorPisSpecified = true;
            tcValoresRPS.ValorCofins = nfse.Cofins;
            tcValoresRPS.ValorCofinsSpecified = true;
            tcValoresRPS.ValorInss = nfse.INSS;
            tcValoresRPS.ValorInssSpecified = true;
            tcValoresRPS.ValorIr = nfse.IRRF;
            tcValoresRPS.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
            tcValoresRPS.ValorCsll = nfse.CSLL;
            tcValoresRPS.ValorCsllSpecified = true;



            // IssRetido is 1 when any ISS is withheld and 2 otherwise, and the same test controls
            // whether ResponsavelRetencao and ValorIss are emitted.
            tcDadosServicoRPS.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            tcValoresRPS.OutrasRetencoes = nfse.Outras_Retencoes;
            tcValoresRPS.OutrasRetencoesSpecified = tcValoresRPS.OutrasRetencoes > 0 ? true : false;

            // ResponsavelRetencaoISSQN must not be null; "T" in any case maps to 1 and every other
            // value maps to 2.
            if (nfse.ResponsavelRetencaoISSQN.Equals("T", StringComparison.OrdinalIgnoreCase))
            {
                tcDadosServicoRPS.ResponsavelRetencao = 1; //T = 1 = Tomador;
            }
            else
            {
                tcDadosServicoRPS.ResponsavelRetencao = 2; //2 = Prestador
            }
            tcDadosServicoRPS.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            tcValoresNFSe.BaseCalculo = ConversorHelper.Round(nfse.Base_Calculo, 2);
            tcValoresRPS.Aliquota = (nfse.AliquotaISS > 0 ? ConversorHelper.Round(nfse.AliquotaISS, 2) : 0);
            tcValoresRPS.AliquotaSpecified = true;
            // With incidence "D" the rate is left out unless the provider is a Simples Nacional
            // optant (value 1), which depends on Gerar_LoteRPS having set OptanteSimplesNacional
            // first.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                tcValoresRPS.AliquotaSpecified = false;
                if (infDps.OptanteSimplesNacional == 1)
                    tcValoresRPS.AliquotaSpecified = true;
            }


            tcValoresNFSe.ValorLiquidoNfse = ConversorHelper.Round(nfse.Valor_Total_Liquido, 2);
            tcValoresRPS.ValorIss = ConversorHelper.Round(nfse.ISSQN, 2);
            tcValoresRPS.ValorIssSpecified = nfse.ISSQN_Retido > 0;

            tcValoresRPS.DescontoCondicionado = 0;
            tcValoresRPS.DescontoCondicionadoSpecified = true;
            tcValoresRPS.DescontoIncondicionado = nfse.Desconto_Incondicional;
            tcValoresRPS.DescontoIncondicionadoSpecified = true;

            // The service code loses its dots and gains the "Item" prefix, e.g. "14.01" gives
            // "Item1401", which must be a member of tsItemListaServico.
            string enumItemListaServico = string.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));
            if (!Enum.IsDefined(typeof(tsItemListaServico), enumItemListaServico))
                throw new Exception("Lista de serviço inválida!");

            tcDadosServicoRPS.ItemListaServico = (tsItemListaServico)Enum.Parse(typeof(tsItemListaServico), enumItemListaServico);

            int codigoCnae = 0;
            // CNAE is sent only when it parses as an integer greater than zero.
            if (int.TryParse(nfse.Emi_CNAE, out codigoCnae))
            {
                if (codigoCnae > 0)
                {
                    tcDadosServicoRPS.CodigoCnae = codigoCnae;
                    tcDadosServicoRPS.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {

                tcDadosServicoRPS.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }


            tcDadosServicoRPS.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // With incidence "D" the incidence municipality is the provider's own IBGE code;
            // otherwise the record's incidence city code is used.
            tcDadosServicoRPS.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            tcDadosServicoRPS.MunicipioIncidenciaSpecified = true;

            tcDadosServicoRPS.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            int enumNaturezaOperacao = 1;
            // A non-numeric natureza falls back to 1; it cannot be empty here because
            // Gerar_LoteRPS already rejected that case.
            enumNaturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out enumNaturezaOperacao) ? enumNaturezaOperacao : 1;//Para tratar o caso onde retorna o campo vazio
            tcDadosServicoRPS.ExigibilidadeISS = Convert.ToSByte(enumNaturezaOperacao);

            return tcDadosServicoRPS;
        }
        /// <summary>
        /// Unlike the lot header, the provider document here is not padded before being tagged as
        /// Cnpj.
        /// </summary>
        private tcIdentificacaoPessoaEmpresa Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcIdentificacaoPessoaEmpresa tcPrestador = infDps.Prestador = new tcIdentificacaoPessoaEmpresa();

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;

            tcPrestador.CpfCnpj = tcCpfCnpj;
            tcPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            return tcPrestador;
        }
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            string cnpjCpfTomador = nfse.Cli_CPF_CNPJ;
            // Foreign customers (state "EX") send a fixed 11-digit document, which the length rule
            // below tags as Cpf.
            if (nfse.Cli_Estado == "EX")
                cnpjCpfTomador = "12345678911";

            tcDadosTomador tcTomador = infDps.TomadorServico = new tcDadosTomador();
            // The check uses the original Cli_CPF_CNPJ, so a foreign customer with an empty
            // document gets no identification block.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                // Length alone picks the tag: more than 11 characters is Cnpj, so a formatted
                // "123.456.789-09" (14 characters) is tagged Cnpj.
                tcTomador.IdentificacaoTomador = new tcIdentificacaoPessoaEmpresa()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = cnpjCpfTomador.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = cnpjCpfTomador

                    }
                };
            }
            tcTomador.RazaoSocial = nfse.Cli_RazaoSocial;

            if (nfse.Cli_Inscricao_Municipal != "" && tcTomador.IdentificacaoTomador != null)
            {
                // IdentificacaoTomador is null when Cli_CPF_CNPJ is empty, so a municipal
                // registration without a document is not sent; a null registration also enters
                // this branch.
                tcTomador.IdentificacaoTomador.InscricaoMunicipal = nfse.Cli_Inscricao_Municipal;
            }

            tcEndereco tcEnderecoTomador = new tcEndereco();
            tcEnderecoTomador.Endereco = nfse.Cli_Logradouro;

            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
            {
                tcEnderecoTomador.Numero = nfse.Cli_Numero;
            }
            else
            {
                tcEnderecoTomador.Numero = "1"; //aceita somente numerico, não pode ser SN;
            }

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
            {
                tcEnderecoTomador.Complemento = nfse.Cli_Complemento;
            }
            tcEnderecoTomador.Bairro = nfse.Cli_Bairro;
            if (nfse.Cli_Estado == "EX")
                tcEnderecoTomador.CodigoMunicipio = 99999; //Exterior
            else
                tcEnderecoTomador.CodigoMunicipio = nfse.Cli_Cod_Municipio;

            // Enum.IsDefined is case-sensitive, so Cli_State must match a tsUf member exactly, and
            // "EX" passes only if tsUf defines it.
            if (!Enum.IsDefined(typeof(tsUf), nfse.Cli_Estado))
            {
                throw new Exception("Estado do cliente inválido!");
            }
            tcEnderecoTomador.Uf = (tsUf)Enum.Parse(typeof(tsUf), nfse.Cli_Estado);
            tcEnderecoTomador.Cep = nfse.Cli_CEP;

            tcEnderecoTomador.Cep = nfse.Cli_CEP;
            // The 99999 set above for foreign customers is kept; otherwise the customer
            // municipality code is what gets sent.
            if (nfse.Cli_Estado != "EX")
                tcEnderecoTomador.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            tcTomador.Item = tcEnderecoTomador;

            tcContato tcContatoTomador = new tcContato();
            List<string> list = new List<string>();
            var email = string.Empty;
            var telefone = string.Empty;
            // Only parentheses, hyphens and underscores are removed, e.g. "(11) 9876-5432" becomes
            // "11 98765432" with its space kept.
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first of several semicolon-separated addresses is used, e.g. "a@x;b@y"
                // gives "a@x".
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] arr = nfse.Cli_email.Split(';');
                    email = arr[0];
                }
                else
                    email = nfse.Cli_email;
            }
            // Element names and values pair by position, Email first and then Telefone, and either
            // may be an empty string.
            tcContatoTomador.ItemsElementName = new ItemsChoiceType[] { ItemsChoiceType.Email, ItemsChoiceType.Telefone };
            list.Add(email);
            list.Add(telefone);
            tcContatoTomador.Items = list.ToArray();

            return tcTomador;
        }
        #endregion
    }
}
