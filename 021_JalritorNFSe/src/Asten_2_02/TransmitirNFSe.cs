/*
 * Builds a one-invoice synchronous RPS batch, writes it to an XML file, signs it with the
 * certificate, sends it, and records the outcome on the invoice. Transmitir_NFSe drives the flow:
 * GeraLote creates the batch and its single declaration, then Gerar_Servico, Gerar_Prestador and
 * Gerar_Tomador fill in that declaration. ProcessaRetorno reads the reply's protocol, receipt date
 * and error codes. The CAD_NFSe object is the shared state throughout: the builders read it and
 * write back the batch and RPS numbers, and the reply handling sets its status and message.
 * Follow-up queries through ConsultaNFSe run when the reply or the resulting state calls for them.
 */
using Jalritor.NFS_e.Asten_2_02.Serializacao.servico_nfse;
using System;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using System.Xml;
using System.Xml.Schema;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Evvavex.Util;
using System.Text;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Asten_2_02
{
    /// <summary>
    /// Transmitter for this provider layout; the service settings passed to the base class are used
    /// later for the token rule and for the Transmissao call.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { ; }

        /// <summary>
        /// Serialization, character replacement, signing and saving all work on the same file path,
        /// so each step sees the previous step's output; nothing is sent if the file is not found
        /// after writing.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.servico_nfse.EnviarLoteRpsSincronoEnvio loteRps = this.GeraLote(nfse);

            // For NumeroNota 15 and CodEmpresas 3 the name is "nfse_lote_15_3.xml";
            // FileMode.Create overwrites an earlier file of the same name.
            string nomeArquivoLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string pathArquivoLote = path_Arquivos.NFSe_Lote + @"\" + nomeArquivoLote;

            XmlSerializer ser = new XmlSerializer(typeof(Serializacao.servico_nfse.EnviarLoteRpsSincronoEnvio));
            Stream streamArquivo = new FileStream(pathArquivoLote, FileMode.Create);
            StreamWriter sw = new StreamWriter(streamArquivo, Encoding.UTF8);

            ser.Serialize(streamArquivo, loteRps);
            // The stream must be closed before the file is loaded again below, so that the
            // serialized content is complete on disk.
            streamArquivo.Close();

            if (File.Exists(pathArquivoLote))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(pathArquivoLote);

                // The file starts with an XML declaration, so child index 1 is the root element
                // whose children receive the character replacement.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // Signatures cover the declaration and the batch elements, located through their
                // "Id" attributes, which GeraLote set to "R" plus the RPS number and "L" plus the
                // batch number. Signing comes after the text replacement so the signed content
                // matches what is sent.
                List<string> Tags = new List<string> { "InfDeclaracaoPrestacaoServico", "LoteRps" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = assinar.Assinar(xmlDoc, Tags, "Id");
                xmlDoc.Save(pathArquivoLote);

                Transmissao transmite = new Transmissao(this._servicoNfse, certificado);
                string xmlRetorno = transmite.EnviarLoteRpsEnvio(xmlDoc);

                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // A reply without errors can still lack the verification code, for example when
                // the provider only gave a protocol; the batch is then queried to complete the
                // invoice.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Starts from success and downgrades to Inconformidade if the reply contains any Codigo
        /// element; specific codes then move the state to Aguardando or back to success.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Only the first Protocolo and DataRecebimento elements are read; Convert.ToDateTime
            // parses with the current culture.
            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string strErro = string.Empty;
                string strMsg = string.Empty;
                string strCorrecao = string.Empty;
                // Codigo, Mensagem and Correcao are matched by position. With two errors
                // SituacaoInfo becomes two "Erro:… | Mensagem:… | Correção:…" lines separated by a
                // newline.
                for (int i = 0, size = xmlDoc.GetElementsByTagName("Codigo").Count; i < size; i++)
                {
                    strErro = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    strMsg = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    strCorrecao = string.Empty;
                    // Correcao is optional, so it is taken only when an element exists at the same
                    // index; otherwise the field stays empty.
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i) strCorrecao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;
                    if (i > 0) nfse.SituacaoInfo += System.Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", strErro, strMsg, strCorrecao);
                }
                // strErro holds the code from the last loop pass, so only the final error code is
                // tested here and in the next check; each match replaces the accumulated message.
                if (strErro.Equals("E92")) //RPS gerado com sucesso, aguardando a conversão da NFSe.
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // Both spellings of this code are treated as success, and the note is then fetched
                // by its RPS.
                if (strErro.Equals("E10") || strErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            // Independent of the error handling, a returned InfNfse also triggers a query by RPS,
            // so with code E10 or E010 the query can run twice.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// The token rule is checked before any object is built, so a missing required token stops
        /// the send without creating a file. The builders must run in this order because each later
        /// one attaches to the declaration created by Gerar_Lista_tcRps.
        /// </summary>
        private Serializacao.servico_nfse.EnviarLoteRpsSincronoEnvio GeraLote(CAD_NFSe nfse)
        {
            if (_servicoNfse.SolicitarTokenEmpresa && string.IsNullOrEmpty(nfse.TokenNFSeEmpresa))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o Token no cadastro da empresa emissora da NFSe.");

            Serializacao.servico_nfse.EnviarLoteRpsSincronoEnvio enviarLoteRps = new EnviarLoteRpsSincronoEnvio();
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);


            return enviarLoteRps;
        }

        private tcLoteRps Gerar_tcLoteRps(Serializacao.servico_nfse.EnviarLoteRpsSincronoEnvio enviarLoteRps, CAD_NFSe nfse)
        {


            enviarLoteRps.LoteRps = new tcLoteRps();

            string nextLote = nfse.NumeroLote;
            nfse.NumeroLote = nextLote.ToString();
            // With NumeroLote "42" the batch Id is "L42", the reference the signature uses.
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", nextLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = nextLote.ToString();

            enviarLoteRps.LoteRps.versao = "2.02";

            tcCpfCnpj cpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj();

            // The issuer document is always emitted under the Cnpj choice element.
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpj.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = cpfCnpj;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            enviarLoteRps.LoteRps.Token = nfse.TokenNFSeEmpresa;
            // One RPS per batch, matching the one-element ListaRps built next.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Creates the single declaration and its RPS identification, sets issue date and issuer
        /// tax options, and returns the declaration for the remaining builders.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {

            int rpsGerado = ConversorHelper.Int(nfse.NumeroRPS);

            tcDeclaracaoPrestacaoServico[] lrps = loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];
            tcDeclaracaoPrestacaoServico rps = new tcDeclaracaoPrestacaoServico();
            lrps[0] = rps;

            tcInfDeclaracaoPrestacaoServico infDps = rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            // With RPS number 123 the Id is "R123", the value the signature refers to.
            infDps.Id = string.Format("R{0}", rpsGerado.ToString());
            tcInfRps infRps = infDps.Rps = new tcInfRps();
            string serieRPS = nfse.SerieRPS;

            int TipoRPS = 1;
            // A TipoRPS that does not parse as an integer falls back to 1.
            TipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out TipoRPS) ? TipoRPS : 1;
            infRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = rpsGerado.ToString(),
                Serie = serieRPS,
                Tipo = Convert.ToSByte(TipoRPS)
            };
            //salva caso seja ajustado 
            nfse.NumeroRPS = rpsGerado.ToString();

            // The issue date is the current moment and is reused as the competence date below.
            infRps.DataEmissao = DateTime.Now;

            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // The special regime element is only emitted for a value above zero; zero leaves it
            // out.
            if(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            int Emi_OptanteSimplesNacional = 2;
            // A non-numeric Simples Nacional flag defaults to 2.
            Emi_OptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out Emi_OptanteSimplesNacional) ? Emi_OptanteSimplesNacional : 2;

            infDps.OptanteSimplesNacional = Convert.ToSByte(Emi_OptanteSimplesNacional);
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            infDps.Competencia = infRps.DataEmissao;
            infRps.Status = 1;

            return infDps;
        }

        /// <summary>
        /// Fills amounts, withholding, incidence municipality, service codes and description. Most
        /// optional amounts get their Specified flag only when positive, so zero values are left
        /// out of the XML.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Gerar_Servico
            tcDadosServico Servico = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico Valores = Servico.Valores = new tcValoresDeclaracaoServico();
            // Each amount is formatted to two decimals and parsed back, which rounds it: 10.456
            // becomes "10.46" and then 10.46. Both steps use the current culture, so the round
            // trip stays consistent.
            Valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            Valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            Valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            Valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            Valores.ValorPisSpecified = nfse.PIS > 0;
            Valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            Valores.ValorCofinsSpecified = nfse.Cofins > 0;
            Valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            Valores.ValorInssSpecified = nfse.INSS > 0;
            Valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            Valores.ValorIrSpecified = nfse.IRRF > 0;
            Valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            Valores.ValorCsllSpecified = nfse.CSLL > 0;
            Valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            Valores.OutrasRetencoesSpecified = Valores.OutrasRetencoes > 0;

            // Withholding responsibility is 1 for "T" and 2 for any other value, but it is emitted
            // only when retained ISS is above zero.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                Servico.ResponsavelRetencao = 1;
            }
            else
            {
                Servico.ResponsavelRetencao = 2;
            }

            Servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            Servico.CodigoMunicipio = nfse.Cli_Cod_Municipio;

            // Incidence "D" uses the issuer's IBGE municipality; any other value uses the
            // separately stored incidence municipality.
            Servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            Servico.MunicipioIncidenciaSpecified = true;
            Servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            Valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            Valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));

            // Under incidence "D" the ISS value and rate are sent only when the issuer is a
            // Simples Nacional optant (1) and the ISS is retained (1); in every other case both
            // are always sent.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                Valores.ValorIssSpecified = false;
                Valores.AliquotaSpecified = false;
                if (infDps.OptanteSimplesNacional == 1 && Servico.IssRetido == 1)
                {
                    Valores.ValorIssSpecified = true;
                    Valores.AliquotaSpecified = true;
                }
            }
            else
            {
                Valores.ValorIssSpecified = true;
                Valores.AliquotaSpecified = true;
            }

            Valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            Valores.DescontoIncondicionadoSpecified = Valores.DescontoIncondicionado > 0;

            // The conditional discount is fixed at zero, so its Specified flag is always false and
            // it is never emitted.
            Valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            Valores.DescontoCondicionadoSpecified = Valores.DescontoCondicionado > 0;


            Servico.ItemListaServico = nfse.Cod_Servico;

            int Emi_CNAE = 0;
            // A CNAE is sent only when it parses as an integer greater than zero.
            if (int.TryParse(nfse.Emi_CNAE, out Emi_CNAE))
            {
                if (Emi_CNAE > 0)
                {
                    Servico.CodigoCnae = Emi_CNAE;
                    Servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                Servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            Servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // The natural operation code is required; a non-numeric value falls back to 1 below
            // and becomes the ISS exigibility.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int Emi_NaturezaOperacao = 1;
            Emi_NaturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out Emi_NaturezaOperacao) ? Emi_NaturezaOperacao : 1;
            Servico.ExigibilidadeISS = Convert.ToSByte(Emi_NaturezaOperacao);
            return Servico;
        }

        /// <summary>
        /// Uses the same issuer CNPJ, municipal registration and token as the batch header.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infDps.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj cpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpj.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            prestador.CpfCnpj = cpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            prestador.Token = nfse.TokenNFSeEmpresa;
            return prestador;
        }

        /// <summary>
        /// Buyer identification is added only when a document is present; the name, address and
        /// contact block is always created.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.Tomador = new Serializacao.servico_nfse.tcDadosTomador();
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = (Serializacao.servico_nfse.ItemChoiceType)(nfse.Cli_CPF_CNPJ.Count() > 11 ? 0 : 1),
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1" so the address always carries a number.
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
            endereco.Cep = nfse.Cli_CEP;

            tcContato contato = new tcContato();
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // For a semicolon-separated list only the first address is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] emails = nfse.Cli_email.Split(';');
                    contato.Email = emails[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            // The contact block is attached even when neither phone nor e-mail was filled in.
            tomador.Contato = contato;

            return tomador;
        }
    }
}
