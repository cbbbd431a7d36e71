/*
 * Builds a service-invoice generation request from a CAD_NFSe record, writes it to an XML file,
 * signs it with the certificate, sends it, and copies the response back into the same record.
 * Transmitir_NFSe drives the flow. GeraLote assembles the request object, and the Gerar_* methods
 * each hang one part onto a shared declaration object. The file on disk carries the data from
 * serialization to signing. ProcessaRetorno then sets the protocol, receipt date, situation and
 * messages on the nfse instance, and ConsultaNFSe is called afterwards for certain outcomes.
 */
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NotaGoiania_2_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.NotaGoiania_2_0
{
    /// <summary>
    /// Subclass of Transmitir; the _servicoNfse value handed to Transmissao is not declared here,
    /// so it comes from the base class filled by the constructor.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        #region Construtor

        /// <summary>
        /// Verifica os dados do servico NFSe
        /// </summary>
        /// <param name="servicoNfse">Dados do Servico NFSe</param>
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {
        }

        #endregion Construtor

        #region internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)

        /// <summary>
        /// Transmitir Nota Fiscal de Serviço Eletronica
        /// </summary>
        /// <param name="nfse">Dados do Nfse</param>
        /// <param name="certificado">Dados do Certificado Digital</param>
        /// <param name="path_Arquivos">Path Arquivos do sistema</param>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Variáveis

            GerarNfseEnvio gerarLote = new GerarNfseEnvio();
            string xmlRetorno = string.Empty; ;

            #endregion

            try
            {
                #region Gerar lote

                // Building happens before any file is touched, so a validation exception thrown by
                // a Gerar_* method leaves nothing on disk and sends nothing.
                gerarLote = GeraLote(nfse);

                #endregion

                #region Arquivo de envio e retorno do Lote

                // For example, note 15 of company 3 gives "nfse_lote_15_3.xml"; sending the same
                // note again for the same company overwrites the earlier file, since the stream
                // uses FileMode.Create.
                string nomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
                // Joined with a literal backslash, so NFSe_Lote is expected without a trailing
                // separator and the path follows Windows conventions.
                string path_lote = path_Arquivos.NFSe_Lote + @"\" + nomeArquivo;

                #endregion

                #region Cria o objeto para gerar o arquivo XML do Lote e Gera o arquivo

                // XmlSerializer adds the xsi and xsd namespace declarations to the root, which the
                // signing step strips out afterwards.
                XmlSerializer serializer = new XmlSerializer(typeof(GerarNfseEnvio));

                Stream stream = new FileStream(path_lote, FileMode.Create);
                StreamWriter xmlEnviaArquivo = new StreamWriter(stream, Encoding.UTF8);

                // Serializes directly into the file stream; closing it on the next line flushes
                // the bytes so the file is complete before it is loaded again below.
                serializer.Serialize(stream, gerarLote);

                stream.Close();

                #endregion

                // If the file is missing, the method returns without sending, without changing
                // nfse and without raising an error.
                if (File.Exists(path_lote))
                {
                    #region Assinar Documento XML do Lote

                    XmlDocument xmlAssinarDocument = new XmlDocument();
                    // Whitespace is discarded on load, so the serializer's indentation is not part
                    // of the content that gets signed and sent.
                    xmlAssinarDocument.PreserveWhitespace = false;
                    xmlAssinarDocument.Load(path_lote);
                    // Removes the exact attribute text the serializer emits, and assigning
                    // InnerXml reparses the document; if the attributes appeared in another order
                    // or spacing, the replace would match nothing and they would stay.
                    xmlAssinarDocument.InnerXml = xmlAssinarDocument.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");

                    // Index 0 is the XML declaration the serializer writes and index 1 is the root
                    // element, so the root's children are passed on for character substitution.
                    XmlNodeList tags = xmlAssinarDocument.ChildNodes[1].ChildNodes;

                    TextoHelper.SubstituiCaracteresHTML(tags);

                    // Names the element to be signed; "Id" is passed to Assinar alongside it as
                    // the attribute name.
                    List<String> tag = new List<String>() { "InfDeclaracaoPrestacaoServico" };

                    //Assinando XML de Envio do Lote

                    AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps);

                    // Assinar returns the signed document, which replaces the local one; saving it
                    // next keeps the file on disk identical to what is transmitted.
                    xmlAssinarDocument = assinarNFSe.Assinar(xmlAssinarDocument, tag, "Id");

                    xmlAssinarDocument.Save(path_lote);

                    #endregion

                    #region Transmite XML do Lote

                    Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                    // The signed in-memory document is sent, not the file, and the raw response
                    // text is returned for ProcessaRetorno to parse.
                    xmlRetorno = transmissao.EnviarLoteRpsEnvio(xmlAssinarDocument, nfse);

                    #endregion

                    //Processa o Retorno

                    ProcessaRetorno(xmlRetorno, nfse, certificado);

                    //Verifica se não foi listada a solicitação e obtenção na consulta
                    if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                    {
                        //Realiza a consulta novamente
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }
            }
            catch (Exception)
            {
                // Rethrows unchanged, so a failure in building, writing, signing, sending or
                // parsing reaches the caller with its original stack trace.
                throw;
            }
        }

        #endregion

        #region private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)

        /// <summary>
        /// Processa XML de Retorno.
        /// </summary>
        /// <param name="xmlRetorno">Dados do XMl de retorno</param>
        /// <param name="nfse">Dados do NFSe</param>
        /// <param name="certificado">Dados do Certificado Digital</param>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Cleans the response text before LoadXml, which throws an XmlException on text that
            // is not well-formed.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument documentRetorno = new XmlDocument();
            documentRetorno.LoadXml(xmlRetorno);

            #region Protocolo

            // GetElementsByTagName searches the whole document at any depth, and only the first
            // Protocolo found is used.
            if (documentRetorno.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = documentRetorno.GetElementsByTagName("Protocolo")[0].InnerText;

            #endregion

            #region Data Recebimento

            // Convert.ToDateTime parses using the current culture, and a value it cannot read
            // raises an exception that ends the processing.
            if (documentRetorno.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(documentRetorno.GetElementsByTagName("DataRecebimento")[0].InnerText);

            #endregion

            #region Estrutura Retorno EnviarLoteRPS

            #region Processado com Sucesso

            // Success is the default, so a response with neither Codigo nor InfNfse elements
            // leaves the note marked as processed successfully.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            #endregion

            #region Inconformidade

            // Any Codigo element anywhere in the response switches the situation to nonconformity
            // before the specific codes are examined.
            if (documentRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                //Gravar a flag de situação
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string errocodigo = string.Empty;
                string errodescricao = string.Empty;
                string errocorrecao = string.Empty;

                // Pairs the i-th Codigo with the i-th Mensagem, so each Codigo is expected to have
                // a Mensagem at the same position.
                for (int i = 0, count = documentRetorno.GetElementsByTagName("Codigo").Count; i < count; i++)
                {
                    errocodigo = documentRetorno.GetElementsByTagName("Codigo")[i].InnerText;
                    errodescricao = documentRetorno.GetElementsByTagName("Mensagem")[i].InnerText;

                    errocorrecao = string.Empty;

                    // Correcao is optional and matched by position only. With two codes and one
                    // Correcao, the first error gets that correction and the second an empty one.
                    if (documentRetorno.GetElementsByTagName("Correcao").Count > i)
                        errocorrecao = documentRetorno.GetElementsByTagName("Correcao")[i].InnerText;

                    // Entries are appended with += to whatever SituacaoInfo already held. Each
                    // entry after the first goes on a new line, e.g. "Erro:A | Mensagem:B |
                    // Correção:" then a newline and the next entry.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo +=
                        string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", errocodigo, errodescricao, errocorrecao);

                }

                // After the loop errocodigo holds only the last code, so E92 or L030 is recognized
                // only when it is the final error listed.
                if (errocodigo.Equals("E92"))
                {
                    // E92 turns the nonconformity into a waiting state and replaces all
                    // accumulated error lines with a single message.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                if (errocodigo.Equals("L030"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    // L030 is treated as success and followed at once by an RPS query to fetch the
                    // issued note's data.
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            #endregion

            #region Processado sem Redundancia

            // Runs regardless of the branches above, so a response carrying InfNfse and ending in
            // L030 triggers the query twice.
            if (documentRetorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
            #endregion

            #endregion
        }

        #endregion

        #region private GerarNfseEnvio GeraLote(CAD_NFSe nfse)

        /// <summary>
        /// Gerar_Lista_tcRps must run first because it creates the Rps and the declaration object.
        /// The later methods attach their parts to that object, and their return values are not
        /// used here.
        /// </summary>
        private GerarNfseEnvio GeraLote(CAD_NFSe nfse)
        {
            try
            {
                #region Gerar LOTE

                GerarNfseEnvio gerarNfseEnvio = new GerarNfseEnvio();

                tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(gerarNfseEnvio, nfse);

                #region Gerar Serviço

                Gerar_Servico(infDps, nfse);

                #endregion

                #region Gerar Prestador

                Gerar_Prestador(infDps, nfse);

                #endregion

                #region Gerar Tomador

                Gerar_Tomador(infDps, nfse);

                #endregion

                #endregion

                //Retorna o objeto do lote
                return gerarNfseEnvio;


            }
            catch (Exception)
            {
                throw;
            }
        }

        #endregion

        #region private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(GerarNfseEnvio gerarNfseEnvio, CAD_NFSe nfse)

        /// <summary>
        /// Gera Objeto tc_rps
        /// </summary>
        /// <param name="gerarNfseEnvio">Objeto do envio</param>
        /// <param name="nfse">Dados da NFSe</param>
        /// <returns></returns>
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(GerarNfseEnvio gerarNfseEnvio, CAD_NFSe nfse)
        {
            try
            {
                //Converte o número do RPS
                int nroRps = ConversorHelper.Int(nfse.NumeroRPS);

                // The chained assignments store each new object on its parent and keep a local
                // reference for filling it in.
                var rps = gerarNfseEnvio.Rps = new tcDeclaracaoPrestacaoServico();
                
                var infDps = rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

                #region Lista Rps

                var rps1 = infDps.Rps = new tcInfRps();

                // The number is rendered as an integer with an "R" prefix, e.g. RPS number 42
                // gives Id "R42".
                rps1.Id = string.Format("R{0}", nroRps.ToString());

                string serieRPS = nfse.SerieRPS;

                int tipoRps = 1;
                // TryParse sets tipoRps to 0 when parsing fails, so the ternary restores the
                // default of 1; Convert.ToSByte below throws for values above 127.
                tipoRps = Int32.TryParse(nfse.TipoRPS.ToString(), out tipoRps) ? tipoRps : 1;

                rps1.IdentificacaoRps = new tcIdentificacaoRps()
                {
                    Numero = nroRps.ToString(),
                    Serie = serieRPS,
                    Tipo = Convert.ToSByte(tipoRps)
                };

                // Writes the normalized number back into nfse, so the record holds the same RPS
                // number that was sent.
                nfse.NumeroRPS = nroRps.ToString();

                // Formats the current local time and parses it back, which drops the sub-second
                // part before it is stored as the issue date.
                rps1.DataEmissao = ConversorHelper.Date(
                    DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"));

                infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
                

                // The regime value is always assigned but serialized only when it is greater than
                // zero, following the XmlSerializer "Specified" pattern.
                if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                    infDps.RegimeEspecialTributacaoSpecified = true;

                // Optional elements whose Specified flag is false are left out of the XML
                // entirely.
                infDps.OptanteSimplesNacionalSpecified = false;

                infDps.IncentivoFiscalSpecified = false;

                infDps.CompetenciaSpecified = false;
                
                rps1.Status = 1;

                #endregion

                //Retorna a declaração de prestação de serviço
                return infDps;
            }
            catch
            {
                throw;
            }
        }

        #endregion

        #region private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)

        /// <summary>
        /// Gera o Serviço 
        /// </summary>
        /// <param name="infDps">Objeto da declaração de prestação de serviço</param>
        /// <param name="nfse">Dados da NFSe</param>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            try
            {
                var servico = infDps.Servico = new tcDadosServico();

                var valores = servico.Valores = new tcValoresDeclaracaoServico();

                // Formatting to "0.00" and parsing back rounds to two places under the current
                // culture, e.g. 10.456 becomes 10.46.
                valores.ValorServicos = Decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
                valores.ValorDeducoes = Decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
                // Deductions are sent only when positive; zero or negative values are left out.
                valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;

                valores.ValorPis = Decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
                valores.ValorPisSpecified = nfse.PIS > 0 ? true : false;

                valores.ValorCofins = Decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
                valores.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;

                valores.ValorInss = Decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
                valores.ValorInssSpecified = nfse.INSS > 0 ? true : false;

                valores.ValorIr = Decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
                valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;

                valores.ValorCsll = Decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
                valores.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;

                valores.OutrasRetencoes = Decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
                // Tests the rounded value, unlike PIS and the other taxes, which test the raw
                // value. For example, 0.004 here rounds to 0.00 and is omitted, while a PIS of
                // 0.004 would be sent as 0.00.
                valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;

                servico.ResponsavelRetencaoSpecified = false;

                // Required even when the ISS is due in another municipality, since the check comes
                // before the municipality is chosen.
                if (string.IsNullOrEmpty(nfse.Emi_CodigoSEDETEC))
                    throw new NFSeCustomException("A prefeitura do seu município identifica as cidades através do código SEDETEC. Acesse o cadastro de cidades e informe o código SEDETEC correspondente.");

                // Incidence "D", in any letter case, uses the emitter's code; any other value uses
                // the incidence municipality's code. Both are left-padded to seven digits, e.g.
                // "25300" becomes "0025300".
                servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_CodigoSEDETEC.PadLeft(7, '0')
                    : nfse.CodigoSEDETECMunicipioIncidenciaISSQN.PadLeft(7, '0');

                servico.MunicipioIncidenciaSpecified = false;

                servico.IssRetidoSpecified = false;
                valores.ValorIssSpecified = false;

                // The rate is always serialized, including when it is zero.
                valores.Aliquota = Decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
                valores.AliquotaSpecified = true;

                valores.DescontoIncondicionado = Decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
                valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;

                valores.DescontoCondicionadoSpecified = false;

                servico.CodigoCnaeSpecified = false;
                // The municipal tax code element is filled only when the record has one.
                if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
                {
                    servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
                }

                servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

                // The nature of operation is mandatory; the NFSeCustomException passes through the
                // rethrows to the caller of Transmitir_NFSe.
                if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                    throw new NFSeCustomException("Código da Natureza de Operação não informada.");

                int tipoNatOperacao = 1;
                tipoNatOperacao = Int32.TryParse(nfse.Emi_NaturezaOperacao, out tipoNatOperacao) ? tipoNatOperacao : 1;

                servico.ExigibilidadeISSSpecified = false;

                return servico;

            }
            catch
            {
                throw;
            }
        }

        #endregion

        #region private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)

        /// <summary>
        /// Gera Objeto do Prestador
        /// </summary>
        /// <param name="infDps">Objeto da declaração de prestação de serviço</param>
        /// <param name="nfse">Dados da NFSe</param>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            try
            {
                var prestador = infDps.Prestador = new tcIdentificacaoPrestador();

                var cpfCnpj = prestador.CpfCnpj = new tcCpfCnpj();

                // The emitter document is always tagged as Cnpj, whatever its length.
                cpfCnpj.Item = nfse.Emi_CPF_CNPJ;

                cpfCnpj.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;

                prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

                return prestador;
                

            }
            catch
            {
                throw;
            }
        }

        #endregion

        #region private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)

        /// <summary>
        /// Gera Objeto Tomador
        /// </summary>
        /// <param name="infDps">Objeto da declaração de prestação de serviço</param>
        /// <param name="nfse">Dados da NFSe</param>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            try
            {
                //Gerar objeto Tomador
                var tomador = infDps.Tomador = new tcDadosTomador();

                // Without a customer document, the identification block is left out and only the
                // name, address and contact are sent.
                if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
                {
                    // The choice counts every character, so the document is expected without
                    // punctuation: 11 digits gives Cpf and 14 gives Cnpj.
                    tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                    {
                        CpfCnpj = new tcCpfCnpj()
                        {
                            ItemElementName = (nfse.Cli_CPF_CNPJ.Count() > 11)
                                ? Serializacao.servico_nfse.ItemChoiceType.Cnpj
                                : Serializacao.servico_nfse.ItemChoiceType.Cpf,
                            Item = nfse.Cli_CPF_CNPJ
                        }
                    };
                }

                tomador.RazaoSocial = nfse.Cli_RazaoSocial;

                //Gerar Dados do Endereço do Tomador
                var endereco = tomador.Endereco = new tcEndereco();

                //Preenche com as informações do Tomador
                endereco.Endereco = nfse.Cli_Logradouro;

                //Caso o Tomador não possua número cadastrado, foi informado 1
                if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                    endereco.Numero = nfse.Cli_Numero;
                else
                    endereco.Numero = "1";

                if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                    endereco.Complemento = nfse.Cli_Complemento;

                endereco.Bairro = nfse.Cli_Bairro;

                // Thrown after the rest of the customer data is built, but still before any file
                // is written or sent.
                if (string.IsNullOrEmpty(nfse.Cli_CodigoSEDETEC))
                    throw new NFSeCustomException("A prefeitura do município do tomador identifica as cidades através do código SEDETEC. Acesse o cadastro de cidades e informe o código SEDETEC correspondente.");

                // Left-padded to seven digits in the same way as the service municipality code.
                endereco.CodigoMunicipio = nfse.Cli_CodigoSEDETEC.PadLeft(7, '0');

                endereco.CodigoMunicipioSpecified = true;

                endereco.Uf = nfse.Cli_Estado;

                endereco.Cep = nfse.Cli_CEP;

                // The contact object is always attached, even when it has neither a phone nor an
                // email.
                var contato = new tcContato();

                // Caso o tomador possuir telefone, email, essas informações também é setada para o Tomador
                if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                    contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).
                        Replace("-", string.Empty).Replace("_", string.Empty);

                if (!string.IsNullOrEmpty(nfse.Cli_email))
                {
                    if (nfse.Cli_email.Contains(";"))
                    {
                        string[] split = nfse.Cli_email.Split(';');
                        contato.Email = split[0];
                    }
                    else
                    {
                        contato.Email = nfse.Cli_email;
                    }
                }

                tomador.Contato = contato;
                return tomador;
            }
            catch
            {
                throw;
            }
        }

        #endregion

    }
}
