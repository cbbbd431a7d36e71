/*
 * Builds a single-RPS batch request for one service invoice, writes it to an XML file, signs it
 * with the given certificate, transmits it and records the reply on the invoice entity.
 * Transmitir_NFSe drives the flow: GeraLote fills the serializable request tree through the
 * Gerar_* helpers, the file is saved, reloaded, signed and sent, and ProcessaRetorno maps the
 * reply onto the entity. Several steps write back onto the CAD_NFSe they read, including
 * NumeroLote, NumeroRPS, Situacao and SituacaoInfo. Depending on the outcome, a follow-up query
 * through ConsultaNFSe may run afterwards.
 */
namespace Jalritor.NFS_e.SpeedGov_1_0
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Security.Cryptography.X509Certificates;
    using System.Text;
    using System.Xml;
    using Jalritor.NFS_e.Entidade;
    using Jalritor.NFS_e.SpeedGov_1_0.Serializacao.enviar_lote_rps_envio_v1;
    using Jalritor.NFS_e.UtilNfse;
    using ConversorHelper = Jalritor.NFS_e.ConversorHelper;
    using System.Xml.Serialization;
    using Evvavex.Util;


    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        { }

        /// <summary>
        /// Validation errors from GeraLote, such as a missing operation nature or special regime,
        /// are thrown before any file is created.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region --- Variáveis ---
            // Dados da nota fiscal eletrônica de serviço 
            EnviarLoteRpsEnvio enviarLoteRpsEnvio = GeraLote(nfse);
            #endregion

            #region --- Gerar xml da NFSe ---
            // The file name is keyed by invoice number and company, e.g. note 123 of company 5
            // gives nfse_lote_123_5.xml. FileMode.Create overwrites an earlier file with that
            // name.
            string xmlNomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoXml = path_Arquivos.NFSe_Lote + @"\" + xmlNomeArquivo;
            XmlSerializer serializador = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            Stream stream = new FileStream(caminhoXml, FileMode.Create);
            var writer = new StreamWriter(stream, Encoding.UTF8);
            // The request is serialized straight onto the FileStream.
            serializador.Serialize(stream, enviarLoteRpsEnvio);
            // The stream must be closed before the same path is reloaded below, or the load can
            // find the file locked or incomplete.
            stream.Close();
            #endregion

            #region --- Assinar e Transmitir Lote de NFSe ---
            if (System.IO.File.Exists(caminhoXml))
            {
                XmlDocument arqXmlAssinado = new XmlDocument();
                arqXmlAssinado.PreserveWhitespace = false;
                arqXmlAssinado.Load(caminhoXml);
                // Index 1 picks the node after the XML declaration that the serializer writes, so
                // only the request element's content is passed to the HTML character replacement.
                TextoHelper.SubstituiCaracteresHTML(arqXmlAssinado.ChildNodes[1].ChildNodes);
                var Tags = new List<String>
                    {
                       "InfRps",
                       "LoteRps"
                    };

                // The tag list and the attribute name "Id" are passed to the signer. They match
                // the Id values built in Gerar_tcLoteRps ("L…") and Gerar_Lista_tcRps ("R…").
                AssinarNFSe assina = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps,null);
                arqXmlAssinado = assina.Assinar(arqXmlAssinado, Tags, "Id");
                // The signed document replaces the unsigned file on disk.
                arqXmlAssinado.Save(caminhoXml);
                Transmissao transmitir = new Transmissao(this._servicoNfse, certificado);
                string xml_Retorno = transmitir.EnviarLoteRpsEnvio(arqXmlAssinado);

                ProcessaRetorno(xml_Retorno, nfse, certificado);
                // A status query runs only when the reply was not an error and no verification
                // code has been set yet. The E92 "waiting" case therefore ends here with a lot
                // status query.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && String.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consultar = new ConsultaNFSe();
                    consultar.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
            #endregion
        }

        /// <summary>
        /// Parses the web service reply and sets protocol, receipt date, status and status text on
        /// the invoice. When there is an E10/E010 code, it also starts an RPS query.
        /// </summary>
        private void ProcessaRetorno(String xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // The reply is sanitized before LoadXml. LoadXml throws XmlException if what remains
            // is not well-formed.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno);
            // Only the first Protocolo element is read. If it is absent, the invoice's existing
            // protocol is kept.
            if (xmlRetornoDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlRetornoDoc.GetElementsByTagName("Protocolo")[0].InnerText;
            if (xmlRetornoDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlRetornoDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default. The presence of any Codigo element turns it into a
            // nonconformity below.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlRetornoDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                String codigo = string.Empty;
                String mensagem = string.Empty;
                String correcao = string.Empty;
                // Each Codigo is matched by position with the Mensagem at the same index. Correcao
                // is optional, and an index beyond the Correcao count leaves it blank.
                int quantidadeCodigos = xmlRetornoDoc.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < quantidadeCodigos; i++)
                {
                    codigo = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlRetornoDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (xmlRetornoDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlRetornoDoc.GetElementsByTagName("Correcao")[i].InnerText;
                    // Entries are appended to the existing SituacaoInfo, one per line. For
                    // example, two codes give "Erro:E1 | Mensagem:… | Correção:…", then a newline
                    // and the second entry.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // Only the last code read by the loop decides whether the status is overridden.
                // The messages built above are replaced in both special cases.
                if (codigo.Equals("E92"))
                {
                    // RPS gerado com sucesso, aguardando a conversão da NFSe.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                else if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    // RPS já convertido em NFSe, favor consultar a RPS.
                    // Atualizar para "Processado com Sucesso" na situação da nota.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consultar = new ConsultaNFSe();
                    // This query runs inside ProcessaRetorno. Transmitir_NFSe may still query the
                    // lot afterwards if no verification code was filled in.
                    consultar.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }// fim if codigo.Exist
        }

        #region --- Métodos Privados ---

        /// <summary>
        /// The order matters: the lot must exist before its RPS list, and the InfRps node must
        /// exist before service, provider and taker are attached to it. Each helper both creates
        /// its node and attaches it to the parent.
        /// </summary>
        EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRpsEnvio = new EnviarLoteRpsEnvio();
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRpsEnvio, nfse);
            tcInfRps infRps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return enviarLoteRpsEnvio;
        }

        tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            // The lot number is used as stored. A lot number of "15" gives Id "L15" and NumeroLote
            // "15".
            string idLote = nfse.NumeroLote;

            nfse.NumeroLote = idLote.ToString();
            enviarLoteRps.LoteRps.Id = String.Format("L{0}", idLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = idLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // The batch always carries exactly one RPS, matching the one-element ListaRps built
            // next.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The RPS number goes through ConversorHelper.Int and is written back to the entity in
            // that form. If that yields 42 from "0042", the Id becomes "R42" and NumeroRPS becomes
            // "42".
            int numeroRPS = ConversorHelper.Int(nfse.NumeroRPS);

            tcRps[] rps = loteRps.ListaRps = new tcRps[1];
            tcRps tcRps_temp;
            rps[0] = tcRps_temp = new tcRps();

            tcInfRps infRps_temp = tcRps_temp.InfRps = new tcInfRps();

            infRps_temp.Id = String.Format("R{0}", numeroRPS.ToString());

            string nfe_SerieRPS = nfse.SerieRPS;
            int nfe_tipoRPS = 1;
            // A TipoRPS that does not parse as an integer falls back to 1. Convert.ToSByte throws
            // OverflowException outside -128..127.
            nfe_tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out nfe_tipoRPS) ? nfe_tipoRPS : 1;
            infRps_temp.IdentificacaoRps = new tcIdentificacaoRps { Numero = numeroRPS.ToString(), Serie = nfe_SerieRPS, Tipo = Convert.ToSByte(nfe_tipoRPS) };

            nfse.NumeroRPS = numeroRPS.ToString();
            infRps_temp.DataEmissao = DateTime.Now;

            // A missing operation nature is rejected. A non-numeric one falls back to 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            var nfe_naturezaOperacao = 1;
            nfe_naturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out nfe_naturezaOperacao) ? nfe_naturezaOperacao : 1;
            infRps_temp.NaturezaOperacao = Convert.ToSByte(nfe_naturezaOperacao);

            // A zero special-tax-regime value aborts generation with a message asking for it in
            // the company record.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) == 0)
            {
                throw new NFSeCustomException("É obrigatório informar o Regime Especial de Tributação, no cadastro da empresa! Verifique.");
            }

            infRps_temp.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // The Specified flag makes XmlSerializer emit RegimeEspecialTributacao. A negative
            // value passes the zero check above but is left out of the XML.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps_temp.RegimeEspecialTributacaoSpecified = true;

            var optanteSimples = 2;
            // Falls back to 2 when OptanteSimplesNacional is not numeric.
            optanteSimples = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimples) ? optanteSimples : 2;
            infRps_temp.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);
            infRps_temp.IncentivadorCultural = 2;
            infRps_temp.Status = 1;

            return infRps_temp;
        }

        /// <summary>
        /// Copies the invoice amounts into tcValores. Each XSpecified flag controls whether
        /// XmlSerializer writes the element: optional amounts are written only when positive, while
        /// ISS, base, rate and net value are always written.
        /// </summary>
        tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();

            tcValores valores = servico.Valores = new tcValores();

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
            // IssRetido is 1 when a withheld ISS amount exists, otherwise 2.
            valores.IssRetido = (nfse.ISSQN_Retido > 0) ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.ValorIss = nfse.ISSQN;
            valores.ValorIssSpecified = true;
            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;
            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;
            // A negative rate is sent as 0.
            valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS : 0;
            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
            valores.DescontoCondicionado = 0;
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;

            servico.ItemListaServico = nfse.Cod_Servico;
            var cnae = 0;
            // A CNAE is sent only when it parses as a positive integer. Otherwise the element is
            // omitted.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = cnae;
                    servico.CodigoCnaeSpecified = true;
                } ;
            }

            if (!String.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // IncidenciaISSQN must not be null. "D" in either case selects the issuer's
            // municipality, and any other value selects the incidence city code.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            // The description is built from the invoice by MontarDescricaoProdutosHelper, with
            // false as its second argument.
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            
            return servico;
        }

        tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscMunicipal = 0;
            // The municipal registration goes through long, so a non-numeric value becomes "0" and
            // leading zeros are dropped, e.g. "00123" becomes "123".
            inscMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunicipal) ? inscMunicipal : 0;
            prestador.InscricaoMunicipal = inscMunicipal.ToString();

            return prestador;
        }

        tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

            // The taker identification is left out entirely when no CPF/CNPJ is stored.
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
            // An empty street number is sent as "1".
            if (!String.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!String.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;

            String cep = nfse.Cli_CEP;
            int nfeCep = 0;
            // The CEP is sent only if the whole string parses as an int. A hyphenated "12345-678"
            // fails, so the CEP is omitted.
            if (int.TryParse(cep, out nfeCep))
            {
                endereco.Cep = nfeCep;
                endereco.CepSpecified = true;
            }


            tcContato Contato = new tcContato();
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                Contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "");
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                if (nfse.Cli_email.Contains(";"))
                {
                    var arr = nfse.Cli_email.Split(';');
                    Contato.Email = arr[0];
                }
                else
                {
                    Contato.Email = nfse.Cli_email;
                }
            }
            // The contact object is always attached, even when both phone and e-mail are empty.
            tomador.Contato = Contato;

            return tomador;
        }

        #endregion
    }
}
