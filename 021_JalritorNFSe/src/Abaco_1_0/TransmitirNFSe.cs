/*
 * Builds a one-RPS batch request from an NFSe record, writes it to an XML file, signs it, sends
 * it, and records the reply on the same record. GeraLote fills one EnviarLoteRpsEnvio object in
 * steps: batch header, RPS identification, service values, provider and taker. Transmitir_NFSe
 * serializes that object, reloads and signs it, then passes the reply to ProcessaRetorno. The
 * CAD_NFSe instance is shared state throughout: lot and RPS numbers, protocol, receipt date,
 * Situacao and SituacaoInfo are written back to it. It may be handed to ConsultaNFSe for a
 * follow-up query.
 */
using System.IO;
using System.Linq;
using System.Xml;
using System.Collections.Generic;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.Entidade;
using System.Xml.Serialization;
using Evvavex.Util;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Abaco_1_0.Serializacao.servico_nfse;

namespace Jalritor.NFS_e.Abaco_1_0
{
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }

        /// <summary>
        /// Returns nothing; callers read the outcome from nfse. If the batch file is not found
        /// after writing, nothing is signed or sent and nfse keeps only the numbers written during
        /// GeraLote.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Gerar o Lote RPS

            // Runs before any file is written, so a missing natureza de operação raises
            // NFSeCustomException with nothing saved or sent.
            EnviarLoteRpsEnvio EnviarLoteRpsEnvio = GeraLote(nfse);

            #endregion

            // For NumeroNota 123 and CodEmpresas 4 this gives "nfse_lote_123_4.xml".
            // FileMode.Create overwrites an earlier file of that name.
            string arq_lote_rps = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string pathFile = path_Arquivos.NFSe_Lote + "\\" + arq_lote_rps;
            XmlSerializer serializer = new XmlSerializer(typeof(EnviarLoteRpsEnvio));

            Stream fs = new FileStream(pathFile, FileMode.Create);
            var wr = new StreamWriter(fs, System.Text.Encoding.UTF8);
            serializer.Serialize(fs, EnviarLoteRpsEnvio);
            // Closing the stream flushes the serialized XML so that xmlDoc.Load below reads the
            // complete file.
            fs.Close();

            if (File.Exists(pathFile))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;

                xmlDoc.Load(pathFile);

                // Index 1 assumes node 0 is the XML declaration and node 1 is the root element.
                // Characters are replaced before signing, so the signature covers the replaced
                // text.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                #region Assinar XML
                // InfRps sits inside LoteRps, so it is listed before the element that contains it.
                // Both are located by their "id" attribute, the "R…" and "L…" values set in
                // GeraLote.
                List<string> nodes = new List<string> { "InfRps", "LoteRps" };
                AssinarNFSe Assinatura = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = Assinatura.Assinar(xmlDoc, nodes, "id");
                #endregion

                // Overwrites the unsigned file with the signed document that is also transmitted.
                xmlDoc.Save(pathFile);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string result = transmissao.EnviarLoteRpsEnvio(xmlDoc);

                ProcessaRetorno(result, nfse, certificado);

                // A query runs only when the reply did not end as Inconformidade and no
                // verification code is set yet. For example, a reply with only Protocolo leaves
                // Processado_Com_Sucesso, which triggers a lot-status query.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Parses the service reply into nfse. The status starts as Processado_Com_Sucesso and
        /// changes only when at least one Codigo element exists.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = System.Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string codigoMsg = string.Empty;
                string msg = string.Empty;
                string correcao = string.Empty;

                // Codigo, Mensagem and Correcao are paired by position across the whole reply.
                // Each Codigo is expected to have a Mensagem at the same index, while Correcao may
                // be missing.
                int count = xmlDoc.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < count; i++)
                {
                    codigoMsg = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    msg = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;

                    // A code without a matching Correcao gives, for example, "Erro:E4 |
                    // Mensagem:... | Correção:" with an empty correction.
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoMsg, msg, correcao);
                }

                // codigoMsg holds the last code read in the loop, so only the final message
                // decides these two overrides. E92 replaces the whole error list with a waiting
                // message.
                if (codigoMsg.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 is treated as success, and the NFSe is queried right away by its
                // RPS.
                if (codigoMsg.Equals("E10") || codigoMsg.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        /// <summary>
        /// Gerar_tcLoteRps must run first because its return value receives the RPS list. The
        /// service, provider and taker parts are attached to the InfRps created in the second step.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio EnviarLoteRpsEnvio = new EnviarLoteRpsEnvio();

            #region LoteRps
            tcLoteRps LoteRps = Gerar_tcLoteRps(EnviarLoteRpsEnvio, nfse);
            #endregion

            #region tcRps  
            tcInfRps InfRps = Gerar_Lista_tcRps(LoteRps, nfse);
            #endregion

            Gerar_Servico(InfRps, nfse);
            Gerar_Prestador(InfRps, nfse);
            Gerar_Tomador(InfRps, nfse);

            return EnviarLoteRpsEnvio;
        }

        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            string numeroLote = nfse.NumeroLote;
            nfse.NumeroLote = numeroLote.ToString();

            // A lot number "57" gives the id "L57". The signing step refers to this id.
            enviarLoteRps.LoteRps.id = string.Format("L{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Matches the one-element ListaRps built in Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        private tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            var numeroRps = ConversorHelper.Int(nfse.NumeroRPS);

            loteRps.ListaRps = new tcRps[1];

            var tcRps = new tcRps();
            loteRps.ListaRps[0] = tcRps;

            var tcInfRps = tcRps.InfRps = new tcInfRps();

            // Prefixes "R" to the RPS number; this is the id the InfRps signature refers to.
            tcInfRps.id = string.Format("R{0}", numeroRps.ToString());

            string serie = nfse.SerieRPS;
            int tipo = 1;
            // A TipoRPS that does not parse falls back to 1. Convert.ToSByte throws
            // OverflowException for values above 127, which applies to every field converted this
            // way below.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;

            tcInfRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRps.ToString(),
                Serie = serie,
                Tipo = System.Convert.ToSByte(tipo)
            };

            // Writes the converted number back so nfse holds the same RPS number that was sent.
            nfse.NumeroRPS = numeroRps.ToString();
            // The emission date is the moment the batch is built and is not stored on nfse.
            tcInfRps.DataEmissao = System.DateTime.Now;

            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int natureza = 1;
            // Only an empty value is rejected above; a non-numeric value is sent as 1.
            natureza = int.TryParse(nfse.Emi_NaturezaOperacao, out natureza) ? natureza : 1;
            tcInfRps.NaturezaOperacao = System.Convert.ToSByte(natureza);
            tcInfRps.RegimeEspecialTributacao = System.Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // Through XmlSerializer's Specified convention, the regime element is emitted only
            // when it is above zero.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                tcInfRps.RegimeEspecialTributacaoSpecified = true;
            
            int incentivadorCultural = 2;
            // Despite the variable name, this holds the Simples Nacional option, falling back to 2
            // when it does not parse.
            incentivadorCultural = int.TryParse(nfse.Emi_OptanteSimplesNacional, out incentivadorCultural) ? incentivadorCultural : 2;
            tcInfRps.OptanteSimplesNacional = System.Convert.ToSByte(incentivadorCultural);
            tcInfRps.IncentivadorCultural = 2;
            tcInfRps.Status = 1;

            return tcInfRps;
        }

        private tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();

            tcValores valores = servico.Valores = new tcValores();

            valores.ValorServicos = nfse.Valor_Total_Servicos;
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            // Optional amounts are emitted only when positive, via their Specified flags.
            // ValorIss, BaseCalculo, Aliquota and ValorLiquidoNfse are always emitted, even when
            // zero.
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
            // Sends 1 when any ISS is retained and 2 otherwise.
            valores.IssRetido = nfse.ISSQN_Retido > 0 ? System.Convert.ToSByte(1) : System.Convert.ToSByte(2);
            valores.ValorIss = nfse.ISSQN;
            valores.ValorIssSpecified = true;
            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;
            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;
            // Converts a percentage to a fraction, so an AliquotaISS of 5 is sent as 0.05.
            valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS / 100 : 0;
            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
            valores.DescontoCondicionado = 0;
            // The conditional discount is fixed at 0, so this element is never emitted.
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;

            servico.ItemListaServico = nfse.Cod_Servico;

            int codigoCnae;
            // CNAE is sent only when it parses as an integer greater than zero.
            if (int.TryParse(nfse.Emi_CNAE, out codigoCnae))
            {
                if (codigoCnae > 0)
                {
                    servico.CodigoCnae = codigoCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // When incidence is "D" in either case, the issuer's IBGE municipality is used;
            // otherwise the incidence city is used.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.Discriminacao = UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return servico;
        }

        private tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long iMun = 0;
            // The inscription is sent as a number converted back to text. "00123" becomes "123",
            // and non-numeric input becomes "0".
            iMun = long.TryParse(nfse.Emi_Inscricao_Municipal, out iMun) ? iMun : 0;
            prestador.InscricaoMunicipal = iMun.ToString();

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = tomador.Endereco = new tcEndereco();

            endereco.Endereco = nfse.Cli_Logradouro;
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
            int iCep = 0;
            // The CEP is included only when the whole string parses as an int. "12345-678" fails,
            // so the CEP is omitted.
            if (int.TryParse(cep, out iCep))
            {
                endereco.Cep = iCep;
                endereco.CepSpecified = true;
            }

            tcContato contato = new tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", "");

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // For a ';'-separated list, only the first address is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    var email = nfse.Cli_email.Split(';');
                    contato.Email = email[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            // The contact block is always attached, even when it holds neither phone nor email.
            tomador.Contato = contato;

            return tomador;
        }
    }
}
