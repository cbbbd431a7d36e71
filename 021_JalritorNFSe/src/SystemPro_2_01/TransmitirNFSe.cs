/*
 * Builds an RPS submission from a CAD_NFSe record, writes it to the lot folder as XML, signs it
 * with the given certificate, sends it through Transmissao, and writes what the reply says back
 * onto the same CAD_NFSe. GeraLote assembles the request in a fixed order: the declaration and RPS
 * identification first, then service values, provider and taker, each attaching its part to one
 * shared tcInfDeclaracaoPrestacaoServico. ProcessaRetorno reads protocol, status and error
 * messages from the reply, with special handling for codes E10/E010 and E92. When the reply
 * carries an InfNfse, it checks the taker's CPF/CNPJ and then stores the note number, the tax
 * values and a distribution copy of the Nfse element. Results reach the caller only through the
 * mutated CAD_NFSe, the files written and thrown exceptions.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.SystemPro_2_01.Serializacao;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.SystemPro_2_01
{
    /// <summary>
    /// Provider-specific transmitter that inherits from Transmitir and overrides Transmitir_NFSe to
    /// generate, sign, send and interpret a single RPS.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        #region Construtor

        /// <summary>
        /// The service configuration is handed to the base class; Transmitir_NFSe later passes
        /// _servicoNfse on to Transmissao.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {
        }

        #endregion

        #region Métodos Internos

        /// <summary>
        /// Runs the whole cycle for one note: build, save, sign, overwrite the saved file, send,
        /// process the reply. Validation exceptions from GeraLote surface before any file is
        /// created.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            GerarNfseEnvio lote = GeraLote(nfse);

            #region Salvar o XML de solicitação

            // For NumeroNota 123 and CodEmpresas 7 this gives nfse_lote_123_7.xml; FileMode.Create
            // overwrites an earlier lot file for the same note and company.
            string nomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var caminhoArquivo = path_Arquivos.NFSe_Lote + "\\" + nomeArquivo;
            XmlSerializer XmlSerial = new XmlSerializer(typeof(GerarNfseEnvio));
            Stream FileStream = new FileStream(caminhoArquivo, FileMode.Create);
            StreamWriter TextWriter = new StreamWriter(FileStream, Encoding.UTF8);
            XmlSerial.Serialize(FileStream, lote);
            // Closing releases the file handle so that doc.Load below can reopen the same path.
            FileStream.Close();

            // If the file is not there, nothing is sent and nfse keeps its previous status.
            if (System.IO.File.Exists(caminhoArquivo))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(caminhoArquivo);
                // ChildNodes[1] is taken as the root element, with index 0 being the XML
                // declaration written by the serializer; the character replacement runs before
                // signing so that the signature covers the replaced text.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                //Adiciona após a tag inicial se necessita de assinaturas dos Itens, caso não seja necessário apagar _tagsAssinar
                var _tagsAssinar = new List<string> { "InfDeclaracaoPrestacaoServico" };

                // The signer is created for the send-lot-RPS service type, which it receives along
                // with the certificate.
                AssinarNFSe _AssinaturaDigital = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps);

                // "Id" is the attribute name passed for the signed element; Gerar_tcInfDec sets it
                // to "R" plus the RPS number.
                doc = _AssinaturaDigital.Assinar(doc, _tagsAssinar, "Id");
                // Overwrites the unsigned lot file, so the file on disk matches the document that
                // is sent.
                doc.Save(caminhoArquivo);

                #region Enviar Lote RPS

                Transmissao _transmissao = new Transmissao(_servicoNfse, certificado);
                // The reply string goes straight to ProcessaRetorno, which updates nfse in place.
                var result = _transmissao.EnviarLoteRpsEnvio(doc);

                ProcessaRetorno(result, nfse, certificado, path_Arquivos);

                #endregion
            }

            #endregion
        }

        /// <summary>
        /// Status is decided in three layers, and each later layer can overwrite an earlier one: a
        /// default of success, then the error-code block, then the InfNfse block.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Special characters are cleaned before LoadXml so that the reply can be parsed.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(xmlRetorno);
            // GetElementsByTagName searches every depth of the document, so the first Protocolo
            // anywhere in the reply is used.
            if (XMLDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = XMLDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (XMLDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(XMLDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is only the default; the blocks below replace it when the reply has errors.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            #region Tratativa de exceções de retorno.

            // The presence of any Codigo element is taken as an error reply.
            if (XMLDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string codigo_erro = string.Empty;
                string mesagem_erro = string.Empty;
                string correcao_erro = string.Empty;

                int contErro = XMLDoc.GetElementsByTagName("Codigo").Count;
                // The i-th Codigo is paired with the i-th Mensagem and Correcao by position, and a
                // missing partner becomes empty. Two errors give two "Erro:… | Mensagem:… |
                // Correção:…" lines separated by a newline.
                for (int i = 0; i < contErro; i++)
                {
                    codigo_erro = XMLDoc.GetElementsByTagName("Codigo")[i].InnerText;

                    mesagem_erro = string.Empty;
                    if (XMLDoc.GetElementsByTagName("Mensagem").Count > 0 && XMLDoc.GetElementsByTagName("Mensagem")[i] != null)
                        mesagem_erro = XMLDoc.GetElementsByTagName("Mensagem")[i].InnerText;

                    correcao_erro = string.Empty;
                    if (XMLDoc.GetElementsByTagName("Correcao").Count > 0 && XMLDoc.GetElementsByTagName("Correcao")[i] != null)
                        correcao_erro = XMLDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo_erro, mesagem_erro, correcao_erro);


                    #region Ajustar as situaçãoes que possa vir a NFS-e como cancelada

                    // An already-cancelled code replaces all text gathered so far and restores
                    // success, then queries the note. Later iterations only append text and do not
                    // reset Situacao.
                    if (codigo_erro.Equals("E10") || codigo_erro.Equals("E010")) // Nota Já cancelada
                    {
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }

                    #endregion
                }

                #region Verificar se não veio uma NFS(o RPS já foi utilizado para uma nota)

                // codigo_erro holds the last code from the loop, so only the final error is
                // checked. Codes E4 then E92 give Aguardando, while E92 then E4 leave
                // Inconformidade.
                if (codigo_erro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                #endregion
            }

            #endregion

            // An issued note in the reply overrides whatever the error block decided, because
            // success is set again further down.
            if (XMLDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfse = UtilNfse.XMLHelper.FindNode(XMLDoc.ChildNodes, "InfNfse");

                #region Validar se o RPS já foi utilizado por outro cliente

                if (infNfse != null)
                {
                    XmlNode identificacaoTomador = UtilNfse.XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        XmlNode cpfCnpj = UtilNfse.XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpj != null)
                        {
                            string cpfCnpjRetorno = string.Empty;

                            XmlNode nodeCpf = UtilNfse.XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (nodeCpf != null)
                            {
                                if (!string.IsNullOrEmpty(nodeCpf.InnerText))
                                    cpfCnpjRetorno = nodeCpf.InnerText;
                            }

                            XmlNode nodeCnpj = UtilNfse.XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (nodeCnpj != null)
                            {
                                if (!string.IsNullOrEmpty(nodeCnpj.InnerText))
                                    cpfCnpjRetorno = nodeCnpj.InnerText;
                            }

                            // Cnpj is read after Cpf, so Cnpj wins when both are filled. The
                            // values are compared as exact strings with Cli_CPF_CNPJ, and a
                            // mismatch throws because the RPS number was used for a different
                            // taker.
                            if (!string.IsNullOrEmpty(cpfCnpjRetorno))
                            {
                                if (!cpfCnpjRetorno.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // The NFS-e number is taken only when it is non-empty; otherwise
                    // nfse.NumeroNFSe keeps its earlier value.
                    var numeroRetorno = UtilNfse.XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroRetorno))
                        nfse.NumeroNFSe = numeroRetorno;
                }

                #endregion

                #region Montar as informações de retorno da nota fiscal

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The full cleaned reply is kept, not just the Nfse element.
                nfse.RetornoXML = xmlRetorno;

                if (XMLDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = XMLDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                // When the reply had no Protocolo, the verification code stands in as the protocol
                // number.
                if (string.IsNullOrEmpty(nfse.NumeroProtocolo))
                    nfse.NumeroProtocolo = nfse.Codigo_Verificacao;

                if (XMLDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    var outrasinformacoes = XMLDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The Contains check keeps repeated processing from appending the same text
                    // twice. The same text is also stored in OutrasInformacoes and LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outrasinformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasinformacoes);

                    nfse.OutrasInformacoes = outrasinformacoes;

                    nfse.LinkNfse = outrasinformacoes;
                }

                // Uses the NFS-e number set above; for NFS-e 456 of company 7 the file is
                // NFSe_456_7.xml in the distribution folder.
                string nomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string caminhoArquivo = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivo;
                string retornoArquivo = string.Empty;
                if (XMLDoc.GetElementsByTagName("Nfse").Count > 0)
                    retornoArquivo = XMLDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                #region Gerar xml sem a assinatura

                // After this reload, XMLDoc holds only the Nfse element, so the value lookups
                // below search inside it. If there was no Nfse element, they search the whole
                // reply.
                if (!string.IsNullOrEmpty(retornoArquivo))
                {
                    // salvar o XML de distribuiçao sem a assinatura.
                    XMLDoc.LoadXml(retornoArquivo);
                    XMLDoc.Save(caminhoArquivo);
                }

                #endregion

                #region Atualizar valore de retorno: Aliquota, ValorIss, BaseCalculo

                // Each tax value is copied only when its element exists, converted by
                // RetornaValorDecimal; a missing element leaves the earlier Ret_ value unchanged.
                if (XMLDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = UtilNfse.ConversorHelper.RetornaValorDecimal(XMLDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (XMLDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = UtilNfse.ConversorHelper.RetornaValorDecimal(XMLDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (XMLDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = UtilNfse.ConversorHelper.RetornaValorDecimal(XMLDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (XMLDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = UtilNfse.ConversorHelper.RetornaValorDecimal(XMLDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }

                #endregion

                #endregion
            }
        }

        #region Métodos Internos

        /// <summary>
        /// Gerar_tcInfDec must run first because it creates Rps and InfDeclaracaoPrestacaoServico,
        /// which the other builders attach to. Their return values are not used here.
        /// </summary>
        private GerarNfseEnvio GeraLote(CAD_NFSe nfse)
        {
            GerarNfseEnvio gerarNfseEnvios = new GerarNfseEnvio();

            tcInfDeclaracaoPrestacaoServico infRps = Gerar_tcInfDec(gerarNfseEnvios, nfse);
            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return gerarNfseEnvios;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_tcInfDec(GerarNfseEnvio gerarNfseEnvios, CAD_NFSe nfse)
        {
            // Numero, Id and the value written back to nfse.NumeroRPS all come from this int, so
            // for 42 the Id is "R42".
            int numeroRPS = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);

            tcDeclaracaoPrestacaoServico rps = gerarNfseEnvios.Rps = new tcDeclaracaoPrestacaoServico();

            tcInfDeclaracaoPrestacaoServico infRps = rps.InfDeclaracaoPrestacaoServico =
                new tcInfDeclaracaoPrestacaoServico();

            infRps.Id = string.Format("R{0}", numeroRPS.ToString());

            tcInfRps infRpsRps = infRps.Rps = new tcInfRps();

            int tipoRPS = 1;
            // A failed TryParse sets tipoRPS to 0, so the conditional restores 1 as the default.
            tipoRPS = (int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS)) ? tipoRPS : 1;

            // The series must be exactly "RPI", case-sensitive; any other value stops the
            // submission before any file is written.
            if (!nfse.SerieRPS.Equals("RPI"))
                throw new NFSeCustomException("Série informada é inválida. Para esse provedor a série da NFSe deve ser igual a [RPI].");

            infRpsRps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = numeroRPS.ToString(),
                Serie = nfse.SerieRPS,
                Tipo = Convert.ToSByte(tipoRPS)
            };

            // Writes the normalized RPS number back so that the record matches what was sent.
            nfse.NumeroRPS = numeroRPS.ToString();

            // Emission date and competence both use the current clock, not a date from nfse.
            infRpsRps.DataEmissao = DateTime.Now;

            infRps.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // XmlSerializer writes a member only when its …Specified flag is true, so a special
            // regime of 0 is left out of the XML.
            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps.RegimeEspecialTributacaoSpecified = true;

            int optanteSN = 2;
            // A non-numeric Simples Nacional flag falls back to 2.
            optanteSN = (int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSN)) ? optanteSN : 2;
            infRps.OptanteSimplesNacional = Convert.ToSByte(optanteSN);
            infRps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);

            infRps.Competencia = DateTime.Now;

            infRpsRps.Status = 1;

            return infRps;
        }

        /// <summary>
        /// Always sends exactly one service element, with values, withholding, municipality,
        /// service codes and description.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            infRps.Servico = new tcDadosServico[1];

            tcDadosServico infRpsServico = infRps.Servico[0] = new tcDadosServico();

            tcValoresDeclaracaoServico infRpsServicoValores = infRpsServico.Valores = new tcValoresDeclaracaoServico();
            // Formatting to two decimals and parsing back rounds the value, so 10.456 becomes
            // 10.46.
            infRpsServicoValores.ValorServicos = Decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            infRpsServicoValores.ValorDeducoes = Decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Deductions and federal withholdings are emitted only when positive, so zero values
            // are omitted from the XML.
            infRpsServicoValores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            infRpsServicoValores.ValorPis = Decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            infRpsServicoValores.ValorPisSpecified = nfse.PIS > 0;
            infRpsServicoValores.ValorCofins = Decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            infRpsServicoValores.ValorCofinsSpecified = nfse.Cofins > 0;
            infRpsServicoValores.ValorInss = Decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            infRpsServicoValores.ValorInssSpecified = nfse.INSS > 0;
            infRpsServicoValores.ValorIr = Decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            infRpsServicoValores.ValorIrSpecified = nfse.IRRF > 0;
            infRpsServicoValores.ValorCsll = Decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            infRpsServicoValores.ValorCsllSpecified = nfse.CSLL > 0;
            infRpsServicoValores.OutrasRetencoes = Decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            infRpsServicoValores.OutrasRetencoesSpecified = infRpsServicoValores.OutrasRetencoes > 0;

            // "T" in any case selects 1 and every other value selects 2. The field is emitted only
            // when ISS is actually withheld.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                infRpsServico.ResponsavelRetencao = 1;
            }
            else
            {
                infRpsServico.ResponsavelRetencao = 2;
            }
            infRpsServico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            // "D" uses the provider's IBGE municipality and any other value uses the incidence
            // city; both fields always get the same code.
            infRpsServico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            infRpsServico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            infRpsServico.MunicipioIncidenciaSpecified = true;

            // 1 means ISS withheld and 2 means not withheld, chosen from whether ISSQN_Retido is
            // positive.
            infRpsServico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            infRpsServicoValores.ValorIss = Decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            infRpsServicoValores.Aliquota = Decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            // ISS value and rate are always emitted, even when zero.
            infRpsServicoValores.ValorIssSpecified = true;
            infRpsServicoValores.AliquotaSpecified = true;
            infRpsServicoValores.DescontoIncondicionado = Decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            infRpsServicoValores.DescontoIncondicionadoSpecified = infRpsServicoValores.DescontoIncondicionado > 0;
            // The conditional discount is fixed at 0, so its flag stays false and it is never
            // emitted.
            infRpsServicoValores.DescontoCondicionado = Decimal.Parse(string.Format("{0:0.00}", 0));
            infRpsServicoValores.DescontoCondicionadoSpecified = infRpsServicoValores.DescontoCondicionado > 0;

            infRpsServico.ItemListaServico = nfse.Cod_Servico;

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                infRpsServico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            infRpsServico.Discriminacao = UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse);

            // An empty operation nature throws, while a non-numeric one falls back to 1 as
            // ExigibilidadeISS.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int codNatOp = 1;
            codNatOp = (int.TryParse(nfse.Emi_NaturezaOperacao, out codNatOp)) ? codNatOp : 1;
            infRpsServico.ExigibilidadeISS = Convert.ToSByte(codNatOp);
            return infRpsServico;
        }

        /// <summary>
        /// The provider document is always tagged as Cnpj, whatever its length.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(
            tcInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador infRpsPrestador = infRps.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj infRpsPrestadorCpfCnpj = new tcCpfCnpj();
            infRpsPrestadorCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            infRpsPrestadorCpfCnpj.ItemElementName = SystemPro_2_01.Serializacao.ItemChoiceType.Cnpj;
            infRpsPrestador.CpfCnpj = infRpsPrestadorCpfCnpj;
            infRpsPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            return infRpsPrestador;
        }

        /// <summary>
        /// Fills the taker's identification, name, address and contact. Identification is left out
        /// when Cli_CPF_CNPJ is empty.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            tcDadosTomador infRpsTomador = infRps.Tomador = new tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                infRpsTomador.IdentificacaoTomador = new tcIdentificacaoTomador
                {
                    CpfCnpj = new tcCpfCnpj
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            infRpsTomador.RazaoSocial = nfse.Cli_RazaoSocial;
            tcEndereco infRpsTomadorEndereco = infRpsTomador.Endereco = new tcEndereco();
            infRpsTomadorEndereco.Endereco = nfse.Cli_Logradouro;
            // An empty street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                infRpsTomadorEndereco.Numero = nfse.Cli_Numero;
            else
                infRpsTomadorEndereco.Numero = "1";
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                infRpsTomadorEndereco.Complemento = nfse.Cli_Complemento;
            infRpsTomadorEndereco.Bairro = nfse.Cli_Bairro;
            infRpsTomadorEndereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // The municipality code is always emitted, even when Cli_Cod_Municipio is unset.
            infRpsTomadorEndereco.CodigoMunicipioSpecified = true;
            infRpsTomadorEndereco.Uf = nfse.Cli_Estado;
            infRpsTomadorEndereco.Cep = nfse.Cli_CEP;

            #region Contato

            tcContato infRpsTomadorContato = new tcContato();

            // Removes parentheses, hyphens and underscores but not spaces, so "(11) 9999-0000"
            // becomes "11 99990000".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                infRpsTomadorContato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address of a semicolon-separated list is sent; "a@x;b@y" yields
                // "a@x".
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] emailCliente = nfse.Cli_email.Split(';');
                    infRpsTomadorContato.Email = emailCliente[0];
                }
                else
                {
                    infRpsTomadorContato.Email = nfse.Cli_email;
                }
            }

            // The contact is attached even when both phone and email are empty.
            infRpsTomador.Contato = infRpsTomadorContato;

            #endregion

            return infRpsTomador;
        }

        #endregion

        #endregion
    }
}
