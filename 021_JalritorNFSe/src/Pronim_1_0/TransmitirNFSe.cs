/*
 * Builds a one-RPS ABRASF batch from a single note, saves it as XML in the batch folder, signs it,
 * sends it and turns the reply into the note's protocol, status and message fields. GeraLote fills
 * the serializer object tree through the Gerar_* helpers, each hanging its part under the node the
 * previous helper returned. The note is also written back during building (NumeroRPS) and during
 * reply handling. ProcessaRetorno sets Situacao and SituacaoInfo, and Transmitir_NFSe then reads
 * those fields to decide whether a follow-up query is made.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Pronim_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Pronim_1_0
{
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { }

        /// <summary>
        /// Runs build, save, sign, send and parse in a fixed order, all on the same file path. The
        /// signed XML is saved over the unsigned file before sending, so the batch folder holds
        /// exactly what was transmitted.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            EnviarLoteRpsEnvio lote = GeraLote(nfse);

            // Gerar o path para o XML Lote
            string nomeArquivoLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string nomeArquivo = path_Arquivos.NFSe_Lote + "\\" + nomeArquivoLote;

            // Gerar o XML do lote e salva na pasta de lote
            XmlSerializer ser = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            Stream stream = new FileStream(nomeArquivo, FileMode.Create);
            StreamWriter xmlLote = new StreamWriter(stream, Encoding.UTF8);
            // Serializes straight into the file stream, which also writes the XML declaration as
            // the first node; the reload below relies on that node order.
            ser.Serialize(stream, lote);
            stream.Close();

            // Verifica se o arquivo existe
            if (File.Exists(nomeArquivo))
            {
                XmlDocument docXml = new XmlDocument();
                // The signature is computed over the document as it stands after this load and the
                // edits below, so nothing may change docXml between Assinar and sending.
                docXml.PreserveWhitespace = false;
                docXml.Load(nomeArquivo);
                // Removes the default namespace declaration as text and reparses it through
                // InnerXml, so every element after this point has no namespace when it is signed
                // and sent.
                docXml.InnerXml = docXml.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd\"", string.Empty);

                // ChildNodes[0] is the XML declaration written by the serializer, so index 1 is
                // the EnviarLoteRpsEnvio root whose descendants get their characters substituted.
                TextoHelper.SubstituiCaracteresHTML(docXml.ChildNodes[1].ChildNodes);

                // Signatures are applied to these two elements, located through their "id"
                // attribute, which GeraLote fills with "R" plus the RPS number and "L" plus the
                // batch number.
                List<string> assinarNoTags = new List<string>();
                assinarNoTags.Add("InfRps");
                assinarNoTags.Add("LoteRps");

                // Pegando o certificado e assinando o xml respectivo
                AssinarNFSe assinarNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Assinar returns the document to use from here on, so it replaces docXml before
                // it is saved and sent.
                docXml = assinarNfse.Assinar(docXml, assinarNoTags, "id");
                docXml.Save(nomeArquivo);

                // Transmite o XML
                Transmissao Transmitir = new Transmissao(this._servicoNfse, certificado);
                var xmlRetorno = Transmitir.EnviarLoteRpsEnvio(docXml);

                // Tratar retorno da prefeitura
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // A follow-up query runs only when the reply did not end in Inconformidade and no
                // verification code is on the note yet; for example a final E92 leaves Situacao as
                // Aguardando, so the query below still runs.
                bool foiEnviadoComSucesso = nfse.Situacao != Entidade.TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao);

                if (foiEnviadoComSucesso)
                {
                    // These two IBGE codes pause five seconds and then query the whole batch;
                    // every other municipality queries the batch status instead.
                    if (nfse.Emi_Cod_MunicipioIBGE == 4309407 || nfse.Emi_Cod_MunicipioIBGE == 4317301)
                    {
                        Thread.Sleep(5000);
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                    }
                    else
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Reads a municipality reply into the note, replacing Situacao and, when messages are
        /// present, appending to SituacaoInfo. LoadXml throws on anything that is still not
        /// well-formed after the cleanup on the first line.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Tag lookups search the whole reply and take the first match, wherever that element
            // is nested.
            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            // Convert.ToDateTime parses with the current culture and throws when the text is not a
            // date it recognises.
            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default, and the mere presence of any Codigo element turns the result
            // into Inconformidade.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0) //Obteve erros ou mensagens
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade; //Atualiza a situação
                string Codigo = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                // Codigo and Mensagem are matched by position across the whole document.
                // Mensagem[i] must exist for every Codigo, or the indexer returns null and
                // InnerText throws.
                for (int i = 0, len = xmlDoc.GetElementsByTagName("Codigo").Count; i < len; i++)
                {
                    Codigo = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    Mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;

                    // Correcao is optional and is read from the same parent element as this
                    // Codigo, so it stays empty when this message carries none.
                    XmlElement noCorrecao = xmlDoc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (noCorrecao != null)
                        Correcao = noCorrecao.InnerText;

                    // Messages after the first start on a new line, so two codes give "Erro:A |
                    // ... " and "Erro:B | ..." on separate lines.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo, Mensagem, Correcao);
                }

                // Codigo still holds the value from the last loop pass, so only the last message's
                // code can switch the outcome to waiting or success, and doing so replaces the
                // accumulated message text.
                if (Codigo.Equals("E92")) //Aguardando conversão da NFSe
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Both spellings of this code are treated as success; a single-note query is then
                // made at once so the note receives its remaining data.
                if (Codigo.Equals("E10") || Codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Buscará a nota como consulta unitária para pegar o link
                    if (nfse.Emi_Cod_MunicipioIBGE == 4309407) //Guaíba/RS
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                    else
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        #region Gerar Lote

        /// <summary>
        /// Builds the serializer object for one note; each helper attaches its result to the tree
        /// by assignment, so their return values are not needed here.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();

            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            tcInfRps infRps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return enviarLoteRps;
        }

        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            string numeroLote = nfse.NumeroLote;
            nfse.NumeroLote = numeroLote.ToString();

            // The "L" prefix plus the batch number gives the id the signer looks up, for example
            // batch 42 gives "L42".
            enviarLoteRps.LoteRps.id = string.Format("L{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Must agree with the one-element ListaRps created in Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        private tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The converted number is used for the id, the identification and the value written
            // back to the note; if "0012" converts to 12, the id is "R12" and NumeroRPS becomes
            // "12".
            int numeroRps = ConversorHelper.Int(nfse.NumeroRPS);

            //Preencher lista de RPS
            tcRps[] listaRps = loteRps.ListaRps = new tcRps[1];
            tcRps tcrps_ = new tcRps();
            listaRps[0] = tcrps_;

            tcInfRps infRps = tcrps_.InfRps = new tcInfRps();
            infRps.id = string.Format("R{0}", numeroRps.ToString());

            string serieRps = nfse.SerieRPS;
            int tipoRps = 1;
            // A TipoRPS that does not parse as an int falls back to 1; Convert.ToSByte below
            // throws OverflowException for values outside -128 to 127, and the same applies to the
            // nature and Simples values.
            tipoRps = int.TryParse(nfse.TipoRPS.ToString(), out tipoRps) ? tipoRps : 1;

            infRps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = numeroRps.ToString(),
                Serie = serieRps,
                Tipo = Convert.ToSByte(tipoRps),
            };

            nfse.NumeroRPS = numeroRps.ToString();
            // The emission date is the moment the batch is built, not a date taken from the note.
            infRps.DataEmissao = DateTime.Now;

            // A missing nature code stops the whole transmission, while a present but non-numeric
            // one silently becomes 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int codNaturezaOperacao = 1;
            codNaturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out codNaturezaOperacao) ? codNaturezaOperacao : 1;

            infRps.NaturezaOperacao = Convert.ToSByte(codNaturezaOperacao);
            // The value is always assigned, but with the XmlSerializer Specified convention the
            // element is only written when the regime is greater than zero.
            infRps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps.RegimeEspecialTributacaoSpecified = true;

            int optanteSimplesNacional = 2;
            // Defaults to 2 when the note's value is missing or not numeric.
            optanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional) ? optanteSimplesNacional : 2;
            infRps.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);

            infRps.IncentivadorCultural = 2;
            infRps.Status = 1;

            return infRps;
        }

        private tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();
            tcValores valores = servico.Valores = new tcValores();

            // Both branches fill the same fields and differ only in rounding; here each value is
            // formatted to two decimals and parsed back with the same culture, so 123.456 becomes
            // 123.46.
            if (_servicoNfse.FormatarValoresCasasDecimais == QuantidadeCasasDecimais.DuasCasasDecimais)
            {
                valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
                valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
                // Optional amounts are written only when positive, so a PIS of 0 produces no
                // ValorPis element; ISS, calculation base, rate and net value are always written.
                valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
                valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
                valores.ValorPisSpecified = nfse.PIS > 0 ? true : false;
                valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
                valores.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
                valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
                valores.ValorInssSpecified = nfse.INSS > 0 ? true : false;
                valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
                valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
                valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
                valores.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;

                // Retained ISS is flagged 1 when any retained amount exists and 2 otherwise.
                valores.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
                valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
                valores.ValorIssSpecified = true;
                valores.ValorIssRetido = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN_Retido));
                valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
                valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
                valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;
                valores.BaseCalculo = decimal.Parse(string.Format("{0:0.00}", nfse.Base_Calculo));
                valores.BaseCalculoSpecified = true;
                // A rate of zero or below is sent as 0.
                valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS > 0 ? nfse.AliquotaISS : 0));
                valores.AliquotaSpecified = true;

                valores.ValorLiquidoNfse = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Liquido));
                valores.ValorLiquidoNfseSpecified = true;
                valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
                valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
                // The conditional discount is fixed at 0, so its Specified flag is always false
                // and the element is never written.
                valores.DescontoCondicionado = 0;
                valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;
            }
            else
            {
                valores.ValorServicos = nfse.Valor_Total_Servicos;
                valores.ValorDeducoes = nfse.Outras_Deducoes;
                valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
                valores.ValorPis = nfse.PIS;
                valores.ValorPisSpecified = nfse.PIS > 0 ? true : false;
                valores.ValorCofins = nfse.Cofins;
                valores.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
                valores.ValorInss = nfse.INSS;
                valores.ValorInssSpecified = nfse.INSS > 0 ? true : false;
                valores.ValorIr = nfse.IRRF;
                valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
                valores.ValorCsll = nfse.CSLL;
                valores.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;

                valores.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
                valores.ValorIss = nfse.ISSQN;
                valores.ValorIssSpecified = true;
                valores.ValorIssRetido = nfse.ISSQN_Retido;
                valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
                valores.OutrasRetencoes = nfse.Outras_Retencoes;
                valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;
                valores.BaseCalculo = nfse.Base_Calculo;
                valores.BaseCalculoSpecified = true;
                valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS : 0;
                valores.AliquotaSpecified = true;

                valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
                valores.ValorLiquidoNfseSpecified = true;
                valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
                valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
                valores.DescontoCondicionado = 0;
                valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;
            }

            servico.ItemListaServico = nfse.Cod_Servico;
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
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio; //Código de Tributação do Município

            }
            // An incidence of "D", in either case, uses the issuer's municipality, and any other
            // value uses the separate incidence city; a null IncidenciaISSQN throws here.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            //Monta Descrição do serviço de acordo com cada prefeitura
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);


            return servico;
        }

        private tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long inscricaoMunicipal = 0;
            // Round-tripping through long drops leading zeros and turns non-numeric text into "0";
            // for example "00123" is sent as "123".
            inscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;
            prestador.InscricaoMunicipal = inscricaoMunicipal.ToString();

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

            // The taker's identification is omitted entirely when no CPF/CNPJ is given.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador
                {
                    CpfCnpj = new tcCpfCnpj
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;

            // A missing street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;

            string cep = nfse.Cli_CEP;
            int codCep = 0;

            // The CEP is sent only when the stored text parses as an int; "90000000" is sent,
            // while a hyphenated form fails to parse and the element is left out.
            if (int.TryParse(cep, out codCep))
            {
                endereco.Cep = codCep;
                endereco.CepSpecified = true;
            }

            tcContato contato = new tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", "");

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // When several semicolon-separated addresses are stored, only the first one is
                // sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] listaEmail = nfse.Cli_email.Split(';');
                    contato.Email = listaEmail[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            // The contact block is attached even when neither phone nor email was filled.
            tomador.Contato = contato;

            return tomador;
        }


        #endregion
    }
}
