/*
 * Builds a lot request holding one RPS from a CAD_NFSe, writes it to a file, then signs, validates
 * and sends it, and records the response on the same CAD_NFSe. GeraLote assembles the request
 * through helpers that each attach their part to a shared object graph. Two of those helpers also
 * rewrite nfse.NumeroLote and nfse.NumeroRPS. Transmitir_NFSe reloads the written file, cleans it,
 * signs the LoteRps element, and saves and validates it before transmission. ProcessaRetorno maps
 * the protocol, reception date and error codes onto the nfse status, and either method may follow
 * up with a ConsultaNFSe query.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssSJP_1_0.Schemas;
using Jalritor.NFS_e.IssSJP_1_0.Serializacao.servico_enviar_lote_rps_envio;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using static Jalritor.NFS_e.UtilNfse.XMLHelper;
using Evvavex.Util;

namespace Jalritor.NFS_e.IssSJP_1_0
{
    /// <summary>
    /// Keeps no state of its own; each call works only on the nfse, certificate and paths it
    /// receives, plus the service settings held by the base class.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        #region Contrutor
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {

        }
        #endregion

        #region Transmitir_NFSe
        internal override void Transmitir_NFSe(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            // The lot is built first because building it rewrites nfse.NumeroLote and
            // nfse.NumeroRPS, and the sent XML and later queries must agree on those values.
            EnviarLoteRpsEnvio enviarLoteRps = GeraLote(nfse);
            string nomeArqLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arqRetorno = path_Arquivos.NFSe_Lote + @"\" + nomeArqLote;
            XmlSerializer ser = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            // FileMode.Create overwrites an existing file, so resending the same NumeroNota for
            // the same CodEmpresas replaces the earlier lot file.
            Stream stream = new FileStream(arqRetorno, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);
            ser.Serialize(stream, enviarLoteRps);
            stream.Close();

            if (System.IO.File.Exists(arqRetorno))
            {


                XmlDocument docXML = new XmlDocument();
                docXML.PreserveWhitespace = false;
                // The document is reloaded from disk, so the cleanup and signing below work on
                // exactly what the serializer wrote.
                docXML.Load(arqRetorno);

                //Removendo namespaces padrão, pois a serialização cria esses namespaces desnecessários.
                docXML.InnerXml = docXML.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");

                // ChildNodes[1] is the root element because the serializer writes the XML
                // declaration as node 0. This cleanup and the namespace removal above must happen
                // before signing, since any change after signing would break the signature digest.
                TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

                // Assinatura do RPS
                List<string> tagsASinar = new List<string>() { "LoteRps" };
                AssinarNFSe assinarNfse = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Only the LoteRps element is signed, and it is located through its Id attribute,
                // which Gerar_tcLoteRps sets to "Lote" plus the shortened lot number.
                docXML = assinarNfse.Assinar(docXML, tagsASinar, "Id");

                // The signed document is saved before schema validation, so the file on disk
                // matches what is about to be sent.
                docXML.Save(arqRetorno);

                //Validar o documento xml com o schema
                ValidarXML(docXML);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(docXML);

                // ProcessaRetorno may already change nfse.Situacao here, and for codes E10/E010 it
                // also runs a query by RPS.
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // The lot-situation query runs after a success or an E92 Aguardando outcome when
                // no verification code has arrived yet. If the E10 query inside ProcessaRetorno
                // already filled Codigo_Verificacao, this query is skipped.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
            
        }
        #endregion

        #region ProcessaRetorno
        /// <summary>
        /// Parses the web service response and writes protocol, reception date, status and a text
        /// summary of any errors onto nfse.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // GetElementsByTagName matches the prefixed name exactly, so a response using other
            // prefixes leaves these fields unchanged. Convert.ToDateTime parses with the current
            // culture.
            if (xmlDoc.GetElementsByTagName("ns1:Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("ns1:Protocolo")[0].InnerText;

            if (xmlDoc.GetElementsByTagName("ns1:DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("ns1:DataRecebimento")[0].InnerText);

            // Success is assumed first and is replaced only when at least one ns2:Codigo element
            // is present.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlDoc.GetElementsByTagName("ns2:Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string Coretorno = string.Empty;
                string Mretorno = string.Empty;
                string Aretorno = string.Empty;
                // Codes and messages are paired by index, so the i-th ns2:Mensagem is read as the
                // text for the i-th ns2:Codigo. Correcao is searched only under that code's own
                // parent element.
                for (int i = 0, cont = xmlDoc.GetElementsByTagName("ns2:Codigo").Count; i < cont; i++)
                {
                    Coretorno = xmlDoc.GetElementsByTagName("ns2:Codigo")[i].InnerText;
                    Mretorno = xmlDoc.GetElementsByTagName("ns2:Mensagem")[i].InnerText;
                    Aretorno = string.Empty;

                    XmlElement msgRetorno = xmlDoc.GetElementsByTagName("ns2:Codigo")[i].ParentNode as XmlElement;
                    if (msgRetorno != null && msgRetorno.GetElementsByTagName("ns2:Correcao").Count > 0)
                        Aretorno = msgRetorno.GetElementsByTagName("ns2:Correcao")[0].InnerText;

                    // Each error goes on its own line. SituacaoInfo is appended to, so any text it
                    // held before stays in front. Example: two errors produce two "Erro:… |
                    // Mensagem:… | Correção:…" lines separated by a newline.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Coretorno, Mretorno, Aretorno);
                }

                // After the loop, Coretorno holds only the last code read, so the last error alone
                // decides these overrides. E92 turns the failure into Aguardando and replaces the
                // whole message text.
                if (Coretorno.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // E10 and E010 are treated as success, and the NFSe is then fetched by RPS to pick
                // up its data.
                if (Coretorno.Equals("E10") || Coretorno.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }
        #endregion

        #region ValidarXML
        /// <summary>
        /// Validates against the lot-request schema, registered under its target namespace, plus
        /// the two supporting schemas registered with an empty namespace string. The actual
        /// checking is done by XMLHelper.ValidarXML.
        /// </summary>
        private void ValidarXML(XmlDocument docXML)
        {
            List<SchemaXSD> xsds = new List<SchemaXSD>();
            
            xsds.Add(new SchemaXSD() { NameSpace = "http://nfe.sjp.pr.gov.br/servico_enviar_lote_rps_envio_v03.xsd", Xsd = Rec_XSD.servico_enviar_lote_rps_envio_v03 });

            xsds.Add(new SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.tipos_v03});

            xsds.Add(new SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.xmldsig_core_schema20020212_v03 });
            
            XMLHelper.ValidarXML(docXML, xsds);
        }
        #endregion

        #region GeraLote
        /// <summary>
        /// The lot header is created first, then the single RPS. Service, provider and taker are
        /// then attached to that same InfRps, so the returned root carries the whole graph.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();

            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);

            tcInfRps tcRps = Gerar_Lista_tcRps(loteRps, nfse);

            Gerar_Servico(tcRps, nfse);
            Gerar_Prestador(tcRps, nfse);
            Gerar_Tomador(tcRps, nfse);

            return enviarLoteRps;
        }
        #endregion

        #region Gerar_tcLoteRps
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();
            
            string numeroLote;
            // The first two characters are kept and the next six dropped. Example: "1200000045"
            // becomes "12" + "45" = "1245". NumeroLote must have at least 8 characters, or
            // Substring(8) throws.
            numeroLote = numeroLote = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);
            // The shortened number is written back so later queries use the same lot number that
            // was sent.
            nfse.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Id = string.Format("Lote{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // The list is sized to one RPS here, which matches the single ListaRps slot created in
            // Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }
        #endregion

        #region Gerar_Lista_tcRps
        private tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // Whatever ConversorHelper.Int returns becomes the Id suffix and the Numero, and it is
            // written back to nfse.NumeroRPS below.
            int numeroRPS = ConversorHelper.Int(nfse.NumeroRPS);
            loteRps.ListaRps = new tcRps[1];

            //Preencher RPS
            tcRps rps = new tcRps();
            loteRps.ListaRps[0] = rps;

            tcInfRps infRps = rps.InfRps = new tcInfRps();
            infRps.Id = string.Format("Rps{0}", numeroRPS.ToString());

            string serie = nfse.SerieRPS;

            int tipoRPS = 1;
            // A TipoRPS that does not parse falls back to 1. Convert.ToSByte throws for any value
            // above 127.
            tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ? tipoRPS : 1;
            infRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRPS.ToString(),
                Serie = serie,
                Tipo = Convert.ToSByte(tipoRPS)
            };

            nfse.NumeroRPS = numeroRPS.ToString();
            // Emission date is the local clock at generation time, not a date stored on the nfse.
            infRps.DataEmissao = DateTime.Now;

            int natOper = 1;
            natOper = int.TryParse(nfse.Emi_NaturezaOperacao, out natOper) ? natOper : 1;
            infRps.NaturezaOperacao = Convert.ToSByte(natOper);

            infRps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));

            // RegimeEspecialTributacao is always assigned, but XmlSerializer emits it only when
            // its Specified flag is true, which here means a value above 0.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps.RegimeEspecialTributacaoSpecified = true;

            int simplesNacional = 2;
            // A value that does not parse defaults to 2. This matches the 1/2 convention noted for
            // IncentivadorCultural below.
            simplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out simplesNacional) ? simplesNacional : 2;
            infRps.OptanteSimplesNacional = Convert.ToSByte(simplesNacional);
            infRps.IncentivadorCultural = 2; //1 - Sim, 2 - Não
            infRps.Status = 1;
            return infRps;
        }
        #endregion

        #region Gerar_Servico
        /// <summary>
        /// Optional amounts follow the XmlSerializer rule that an element is written only when its
        /// XxxSpecified flag is true. Most amounts are therefore emitted only when positive.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();

            tcValores valores = servico.Valores = new tcValores();

            valores.ValorServicos = nfse.Valor_Total_Servicos;
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            valores.ValorDeducoesSpecified = (nfse.Outras_Deducoes > 0) ? true : false;
            valores.ValorPis = nfse.PIS;
            valores.ValorPisSpecified = (nfse.PIS > 0) ? true : false;
            valores.ValorCofins = nfse.Cofins;
            valores.ValorCofinsSpecified = (nfse.Cofins > 0) ? true : false;
            valores.ValorInss = nfse.INSS;
            valores.ValorInssSpecified = (nfse.INSS > 0) ? true : false;
            valores.ValorIr = nfse.IRRF;
            valores.ValorIrSpecified = (nfse.IRRF > 0) ? true : false;
            valores.ValorCsll = nfse.CSLL;
            valores.ValorCsllSpecified = (nfse.CSLL > 0) ? true : false;
            // Yes/no flag: 1 when any ISS is retained, otherwise 2.
            valores.IssRetido = (nfse.ISSQN_Retido > 0) ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.ValorIss = nfse.ISSQN;
            // ValorIss, BaseCalculo, Aliquota and ValorLiquidoNfse are always emitted, even when
            // zero.
            valores.ValorIssSpecified = true;
            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = (nfse.ISSQN_Retido > 0) ? true : false;
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = (valores.OutrasRetencoes > 0) ? true : false;
            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;

            // Percentage becomes a fraction: 5 becomes 0.05. Zero or negative rates are sent as 0.
            valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS / 100 : 0;

            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = (valores.DescontoIncondicionado > 0) ? true : false;
            // Always 0, so the Specified check on the next line keeps this element out of the XML.
            valores.DescontoCondicionado = 0;
            valores.DescontoCondicionadoSpecified = (valores.DescontoCondicionado > 0) ? true : false;//Sempre Falso

            servico.ItemListaServico = nfse.Cod_Servico;
            
            int codCnae = 0;
            // CNAE is sent only when it parses as an integer above zero; otherwise the element is
            // omitted.
            if (Int32.TryParse(nfse.Emi_CNAE, out codCnae))
            {
                if (codCnae > 0)
                {
                    servico.CodigoCnae = codCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = ConversorHelper.Int(nfse.Cod_TributacaoMunicipio);
            }

            // IncidenciaISSQN must not be null because of ToUpper. "d" or "D" selects the
            // provider's IBGE municipality; any other value selects the incidence city.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
                servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            else
                servico.CodigoMunicipio = nfse.CodCidadeIBGEIncidenciaISSQN;
            // Discriminacao is built by MontarDescricaoProdutosHelper.MontaDescricao, called with
            // false as its second argument.
            servico.Discriminacao = Jalritor.NFS_e.UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return servico;
        }
        #endregion

        #region Gerar_Prestador
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;

            //Envia a inscrição municipal sem os zeros à esquerda.
            long inscMunicipal = 0;
            // Parsing as long drops leading zeros: "000123" becomes "123". A non-numeric value is
            // sent as "0".
            inscMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunicipal) ? inscMunicipal : 0;
            prestador.InscricaoMunicipal = inscMunicipal.ToString();

            return prestador;
        }
        #endregion

        #region Gerar_Tomador
        private tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

            // The identification block is added only when a document is present. The type is
            // chosen by character count, with more than 11 meaning Cnpj: 11 digits gives Cpf and
            // 14 gives Cnpj. Punctuation counts toward the length.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ?
                                          ItemChoiceType.Cnpj :
                                          ItemChoiceType.Cpf,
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
            endereco.Uf = nfse.Cli_Estado;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            // For state "EX", CodigoMunicipio is still assigned, but the cleared flag keeps it out
            // of the XML.
            if (nfse.Cli_Estado == "EX")
                endereco.CodigoMunicipioSpecified = false;

            string cep = nfse.Cli_CEP;

            int vCEP = 0;
            // Only a purely numeric CEP is sent. "12345678" becomes 12345678, while "12345-678"
            // fails to parse and Cep is omitted.
            if (Int32.TryParse(cep, out vCEP))
            {
                endereco.Cep = vCEP;
                endereco.CepSpecified = true;
            }

            tcContato contato = new tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "");

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // When several addresses are separated by ';', only the first entry is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    var emails = nfse.Cli_email.Split(';');
                    contato.Email = emails[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            // Contato is always attached, even when neither phone nor email was filled.
            tomador.Contato = contato;

            return tomador;
        }
        #endregion
    }
}
