/*
 * Builds a service-invoice issuance request from the shared Nfse record, signs it, checks it
 * against bundled schemas, sends it and writes the outcome back into the same record.
 * Transmitir_NFSe drives the fixed order: GerarXmlEnvioNfse assembles the serializable object tree
 * (Gerar_Lista_tcRps, then Gerar_Servico, Gerar_Prestador and Gerar_Tomador), saves it to disk,
 * signs it and saves it again. ValidarXML and Transmitir follow. ProcessaRetornoPrefeitura then
 * sets status, message text, protocol and verification data on Nfse and issues a follow-up query.
 * Nfse is mutated along the way, including its RPS number, so callers see those changes.
 */
using Evvavex.Cryptography;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NFS_e.Centi_2_0
{
    /// <summary>
    /// Issuance variant that relies on the base class for the Nfse record, certificate, service
    /// settings and output paths; it adds only the request building and reply handling.
    /// </summary>
    internal sealed class TransmitirNFSe : TransmitirV2
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse,
                              CAD_NFSe nfse,
                              X509Certificate2 certificado,
                              Path_Arquivos pathArquivos)
            : base(servicoNfse, nfse, certificado, pathArquivos)
        {
        }

        #region Overrides of TransmitirBase

        /// <summary>
        /// Each step feeds the next, so the order cannot change: the reply cannot be read before
        /// sending, and validation needs the signed document because the signature schema is loaded
        /// too.
        /// </summary>
        public override void Transmitir_NFSe()
        {
            XmlDocument xml = GerarXmlEnvioNfse();

            ValidarXML(xml);

            string retornoTransmissao = Transmitir(xml);

            ProcessaRetornoPrefeitura(retornoTransmissao);
        }

        #endregion

        #region Private Metodhs

        private XmlDocument GerarXmlEnvioNfse()
        {
            // The file name combines the note number and company code, so running the same note
            // again overwrites the earlier batch file.
            var pathFileName = Path.Combine(PathArquivos.NFSe_Lote, $"nfse_lote_{Nfse.NumeroNota}_{Nfse.CodEmpresas}.xml");

            var docXmlEnvio = XMLHelper.SalvaClasseDiscoSerializadaXml(pathFileName,
                                                                    GerarClasseNfse());

            // Signing happens after the first write, so the document first written to disk is the
            // unsigned one.
            AssinarXmlEnvio(docXmlEnvio);

            // Rewrites the same path so the file kept on disk matches the signed document that is
            // validated and sent.
            docXmlEnvio.Save(pathFileName);

            return docXmlEnvio;
        }

        private void AssinarXmlEnvio(XmlDocument xmlEnvio)
        {
            var assinarNfse = new AssinarNFSe(Certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);

            // Only the InfDeclaracaoPrestacaoServico element is signed; it is the node that
            // Gerar_Lista_tcRps creates and the other builders fill.
            var tags = new List<string> {"InfDeclaracaoPrestacaoServico"};

            assinarNfse.Assinar(xmlEnvio, tags, "");
        }

        private string Transmitir(XmlDocument xml)
        {
            return new Transmissao(ServicoNfse, Certificado).Transmitir(xml, Nfse.Emi_Estado, Nfse.Emi_Municipio);
        }

        private void ProcessaRetornoPrefeitura(string retorno)
        {
            var docRetorno = XMLHelper.CarregarXmlMemoria(retorno, false);

            // Any MensagemRetorno element marks the reply as an error; its absence is read as a
            // successfully issued note.
            var mensagensRetorno = docRetorno.GetElementsByTagName("MensagemRetorno");

            if (mensagensRetorno.Count > 0)
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                foreach (XmlNode mensagemRetorno in mensagensRetorno)
                {
                    // Texts are appended with += onto whatever SituacaoInfo already holds, not
                    // onto a cleared value.
                    Nfse.SituacaoInfo += mensagemRetorno.InnerText;

                    // The reference comparison with the last node puts a line break between
                    // messages but not after the final one; for messages A and B the text becomes
                    // A, newline, B.
                    if (mensagensRetorno[mensagensRetorno.Count - 1] != mensagemRetorno)
                        Nfse.SituacaoInfo += Environment.NewLine;

                    // The check runs on the accumulated text. Once it matches, text and status are
                    // replaced with success and the registered note is queried. Any later messages
                    // are appended to the success text and leave the status as success.
                    if (Nfse.SituacaoInfo.Contains("E10 - RPS já informado."))
                    {
                        Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        Nfse.Situacao     = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(Nfse,
                                                     Certificado,
                                                     TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }
            }
            else
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                Nfse.SituacaoInfo = "4 – Processado com Sucesso;";

                // The ?. only covers a missing Id attribute; the first InfNfse element itself is
                // read by index without a check.
                Nfse.NumeroProtocolo = docRetorno.GetElementsByTagName("InfNfse")[0].Attributes["Id"]?.Value;

                Nfse.Codigo_Verificacao = XMLHelper.BuscaConteudoTag(docRetorno,
                                                                    "CodigoVerificacao");

                Nfse.DataRecebimento = XMLHelper.BuscaConteudoTag(docRetorno,
                                                                  "DataEmissao")
                                                .Date();

                // The follow-up query runs on success as well, so data not carried in the issuance
                // reply can be filled in.
                new ConsultaNFSe().Consultar(Nfse,
                                             Certificado,
                                             TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        private Serializacao.servico_nfse.GerarNfseEnvio GerarClasseNfse()
        {
            var gerarNfseEnvio = new Serializacao.servico_nfse.GerarNfseEnvio();

            // Gerar_Lista_tcRps attaches the Rps wrapper to the envelope and returns the inner
            // declaration node; the three builders below hang their sections on that node.
            var infDps = Gerar_Lista_tcRps(gerarNfseEnvio);

            Gerar_Servico(infDps, Nfse);
            Gerar_Prestador(infDps, Nfse);
            Gerar_Tomador(infDps, Nfse);

            return gerarNfseEnvio;
        }

        private Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(Serializacao.servico_nfse.GerarNfseEnvio gerarNfseEnvio)
        {
            int num = Nfse.NumeroRPS.Int();

            var DeclaracaoPrestacaoServico = gerarNfseEnvio.Rps = new Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico();

            var tcInfDeclaracaoPrestacaoServico = DeclaracaoPrestacaoServico.InfDeclaracaoPrestacaoServico = new Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico();

            var rps = tcInfDeclaracaoPrestacaoServico.Rps = new Serializacao.servico_nfse.tcInfRps();

            // The Id is the letter R followed by the parsed number, e.g. RPS 123 gives R123.
            rps.Id = $"R{num.ToString()}";

            // This value is overwritten a few lines below by the formatted-and-reparsed current
            // time.
            rps.DataCompetencia = DateTime.Now;

            string serie = Nfse.SerieRPS;

            int tipo = 1;
            // The type is parsed from its string form and falls back to 1 when it is not an
            // integer; Convert.ToSByte throws for values outside -128..127.
            tipo = Int32.TryParse(Nfse.TipoRPS.ToString(),
                                  out tipo)
                          ? tipo
                          : 1;
            rps.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps()
                                   {
                                       Numero = num.ToString(),
                                       Serie  = serie,
                                       Tipo   = Convert.ToSByte(tipo)
                                   };

            // Writes the parsed number back to the record, so the stored RPS number matches the
            // one sent.
            Nfse.NumeroRPS = num.ToString();

            rps.DataCompetencia = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss").Date();

            // The value is always assigned, but the Specified flag is set only when it is above
            // zero, so a zero regime is left out of the serialized XML.
            tcInfDeclaracaoPrestacaoServico.RegimeEspecialTributacao   = Convert.ToSByte(Nfse.Emi_RegimeEspecialTributacao.Int());
            if(Nfse.Emi_RegimeEspecialTributacao.Int() > 0)
                tcInfDeclaracaoPrestacaoServico.RegimeEspecialTributacaoSpecified = true;

            int sn = 2;
            // A missing or non-numeric Simples Nacional flag defaults to 2.
            sn = Int32.TryParse(Nfse.Emi_OptanteSimplesNacional,
                                out sn)
                     ? sn
                     : 2;
            tcInfDeclaracaoPrestacaoServico.OptanteSimplesNacional = Convert.ToSByte(sn);
            tcInfDeclaracaoPrestacaoServico.IncentivoFiscal        = Convert.ToSByte(Nfse.Emi_IncentivoFiscal);

            rps.Status = 1;
            return tcInfDeclaracaoPrestacaoServico;
        }

        private Serializacao.servico_nfse.tcDadosServico Gerar_Servico(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var servico = infDps.Servico = new Serializacao.servico_nfse.tcDadosServico();

            var valores = servico.Valores = new Serializacao.servico_nfse.tcValoresDeclaracaoServico();

            // Each tax is emitted only when its raw value is positive; zero amounts are left out
            // through the matching Specified flag.
            valores.ValorServicos                = nfse.Valor_Total_Servicos.Round(2);
            valores.ValorDeducoes                = nfse.Outras_Deducoes.Round(2);
            valores.ValorDeducoesSpecified       = nfse.Outras_Deducoes > 0;

            valores.ValorPis                     = nfse.PIS.Round(2);
            valores.ValorPisSpecified            = nfse.PIS > 0;

            valores.ValorCofins                  = nfse.Cofins.Round(2);
            valores.ValorCofinsSpecified         = nfse.Cofins > 0;
            
            valores.ValorInss  = nfse.INSS.Round(2);
            valores.ValorInssSpecified           = nfse.INSS > 0;
            
            valores.ValorIr                    = nfse.IRRF.Round(2);
            valores.ValorIrSpecified           = nfse.IRRF > 0;
            
            valores.ValorCsll                    = nfse.CSLL.Round(2);
            valores.ValorCsllSpecified           = nfse.CSLL > 0;
            
            valores.OutrasRetencoes              = nfse.Outras_Retencoes.Round(2);
            // This flag tests the rounded value rather than the raw one, unlike the taxes above.
            valores.OutrasRetencoesSpecified     = valores.OutrasRetencoes > 0;
            
            valores.ValorIss                     = nfse.ISSQN.Round(2);
            // ISS is always emitted, even when it is zero.
            valores.ValorIssSpecified            = true;

            // Incidence D, in any case, selects the issuer's municipality; any other value selects
            // the separate incidence city code. The same choice feeds MunicipioIncidencia two
            // lines down. ToUpper requires IncidenciaISSQN to be non-null.
            servico.CodigoMunicipio              = ((decimal)(nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN)).Int();
            servico.CodigoPais                   = "1058";
            servico.MunicipioIncidencia          = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;
            
            // Rate and unconditional discount are rounded like the other amounts; the discount is
            // emitted only when its rounded value is positive.
            valores.Aliquota                     = nfse.AliquotaISS.Round(2);
            valores.DescontoIncondicionado       = nfse.Desconto_Incondicional.Round(2);
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;
            
            // A positive retained amount maps to 1, otherwise 2; the field is always marked as
            // present.
            servico.IssRetido                    = nfse.ISSQN_Retido > 0
                                                        ? Convert.ToSByte(1)
                                                        : Convert.ToSByte(2);
            servico.IssRetidoSpecified           = true;

            // T, in any case, maps the withholding party to 1 and anything else to 2. The field is
            // serialized only when ISS is actually retained.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao          = 1;
            }
            else
            {
                servico.ResponsavelRetencao          = 2;
            }

            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;
            servico.ItemListaServico             = nfse.Cod_Servico;

            var CNAE = 0;

            // CNAE is sent only when it parses as an integer greater than zero; values such as 0
            // or non-numeric text are omitted.
            if (Int32.TryParse(nfse.Emi_CNAE, out CNAE))
            {
                if (CNAE > 0)
                {
                    servico.CodigoCnae          = CNAE;
                    servico.CodigoCnaeSpecified = true;
                }
            }
                

            if (!String.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // The description is built before the operation-nature check, so a missing nature
            // still fails after this step has run.
            servico.Discriminacao                = MontarDescricaoProdutosHelper.MontaDescricao(nfse,
                                                                                                false);
            // An empty operation-nature code stops the whole build with NFSeCustomException before
            // anything is transmitted.
            if (String.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int natOpe = 1;
            // A non-numeric code falls back to 1; the parsed value is sent as ExigibilidadeISS.
            natOpe = Int32.TryParse(nfse.Emi_NaturezaOperacao,
                               out natOpe)
                        ? natOpe
                        : 1;

            servico.ExigibilidadeISS = Convert.ToSByte(natOpe);
            servico.ExigibilidadeISSSpecified = true;
            return servico;
        }

        private Serializacao.servico_nfse.tcIdentificacaoPrestador Gerar_Prestador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var prestador = infDps.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();

            var tcCpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj();
            tcCpfCnpj.Item                        = nfse.Emi_CPF_CNPJ;
            // The provider document is always tagged as Cnpj, whatever its length.
            tcCpfCnpj.ItemElementName             = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            prestador.CpfCnpj                    = tcCpfCnpj;
            prestador.InscricaoMunicipal          = nfse.Emi_Inscricao_Municipal;
            return prestador;
        }

        private Serializacao.servico_nfse.tcDadosTomador Gerar_Tomador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var tomador = infDps.Tomador = new Serializacao.servico_nfse.tcDadosTomador();

            // Customer identification is added only when a document is present; otherwise the
            // Tomador carries name, address and contact only.
            if (!String.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new Serializacao.servico_nfse.tcIdentificacaoTomador()
                                               {
                                                   CpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj()
                                                             {
                                                                 ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ?
                                                                  Serializacao.servico_nfse.ItemChoiceType.Cnpj :
                                                                  Serializacao.servico_nfse.ItemChoiceType.Cpf,
                                                                 Item            = nfse.Cli_CPF_CNPJ
                                                             }
                                               }; 
            }
            
            tomador.RazaoSocial       = nfse.Cli_RazaoSocial;
            tomador.InscricaoEstadual = nfse.Cli_Inscricao_Estadual;

            var endereco = tomador.Endereco = new Serializacao.servico_nfse.tcEndereco();

            endereco.Endereco     = nfse.Cli_Logradouro;

            // An empty street number is replaced with 1 rather than left out.
            if (!String.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!String.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;

            endereco.CodigoMunicipio                 = nfse.Cli_Cod_Municipio;
            // The municipality code is always marked as present, even if the customer record has
            // no code.
            endereco.CodigoMunicipioSpecified        = true;
            endereco.Uf                              = nfse.Cli_Estado;
            endereco.Cep                             = nfse.Cli_CEP;

            var tcContato = new Serializacao.servico_nfse.tcContato();

            // Removes only parentheses, hyphens and underscores, so (11) 9999-0000 becomes 11
            // 99990000 with the space kept.
            if (!String.IsNullOrEmpty(nfse.Cli_Telefone))
                tcContato.Telefone = nfse.Cli_Telefone.Replace("(",
                                                               String.Empty)
                                                      .Replace(")",
                                                               String.Empty)
                                                      .Replace("-",
                                                               String.Empty)
                                                      .Replace("_", String.Empty);

            if (!String.IsNullOrEmpty(nfse.Cli_email))
            {
                // When several semicolon-separated addresses are stored, only the first is sent;
                // a@x;b@y gives a@x.
                if (nfse.Cli_email.Contains(";"))
                {
                    var emails    = nfse.Cli_email.Split(new char[] {';'});
                    tcContato.Email = emails[0];
                }
                else
                {
                    tcContato.Email = nfse.Cli_email;
                }
                
            }

            // The contact block is attached even when neither phone nor e-mail was filled.
            tomador.Contato = tcContato;

            return tomador;
        }

        private void ValidarXML(XmlDocument docXML)
        {
            // Validation runs after the signed file was already saved, so a document that fails
            // here still leaves its batch file on disk.
            var schemas = new List<XMLHelper.SchemaXSD>();

            // The ABRASF namespace schema covers the invoice body; the second schema, registered
            // with an empty namespace, covers the signature elements added by AssinarXmlEnvio.
            schemas.Add(new XMLHelper.SchemaXSD
                        {
                            NameSpace = "http://www.abrasf.org.br/nfse.xsd",
                            Xsd       = EL_2_04.Schemas.Rec_XSD.nfse_v2_04
                        });

            schemas.Add(new XMLHelper.SchemaXSD
                        {
                            NameSpace = "",
                            Xsd       = EL_2_04.Schemas.Rec_XSD.xmldsig_core_schema20020212
                        });

            XMLHelper.ValidarXML(docXML, schemas);
        }

        #endregion
    }
}
