/*
 * Builds an ABRASF-style service invoice request from a CAD_NFSe record, writes it to a lot file,
 * signs and validates it, sends it, and records the outcome back on the same record.
 * Transmitir_NFSe drives the whole path. GerarNfseEnvio and its helpers fill the serializable
 * object tree, and the file is then reloaded as an XmlDocument for character replacement, signing
 * and schema checks. ProcessaRetorno reads the response into nfse's protocol, receipt date,
 * Situacao and SituacaoInfo, and may start a ConsultaNFSe query. The CAD_NFSe instance is shared
 * state that every step reads and several steps change, NumeroRPS included.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System.IO;
using System.Xml;
using Evvavex.Util;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.EL_2_04.Serializacao;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.EL_2_04
{
    class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { 
        }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // With NumeroNota 123 and CodEmpresas 4, the file is nfse_lote_123_4.xml, so resending
            // the same note overwrites its earlier lot file.
            string arquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivo_lote = path_Arquivos.NFSe_Lote + @"\" + arquivo;
            GerarNfseEnvio GerarNfseEnvio = this.GerarNfseEnvio(nfse);

            XmlSerializer xs = new XmlSerializer(typeof(GerarNfseEnvio));
            Stream stream = new FileStream(arquivo_lote, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);

            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("ns1", "http://www.abrasf.org.br/nfse.xsd");
            xs.Serialize(stream, GerarNfseEnvio, ns);
            // The stream is closed before the file is reloaded, so the serialized content is on
            // disk and the file is released when Load opens it.
            stream.Close();

            if(System.IO.File.Exists(arquivo_lote))
            {
                XmlDocument docXML = new XmlDocument();
                // Whitespace is kept because the document is signed next, and any change to the
                // signed content after signing would make the signature fail to verify.
                docXML.PreserveWhitespace = true;
                docXML.Load(arquivo_lote);
                // Only a declaration written exactly as version 1.0 with no other attributes is
                // removed; a declaration in any other form stays in the document.
                docXML.InnerXml = docXML.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                // Character replacement runs before signing, so the signature covers the replaced
                // text rather than the original.
                TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);


                List<string> ids = new List<string>();
                ids.Add("ns1:InfDeclaracaoPrestacaoServico");

                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps);

                // Assinar returns the document it signs; the reassignment keeps the signed version
                // for saving, validation and sending.
                docXML = assinarNFSe.Assinar(docXML, ids, "Id");
                 
                // The signed document is saved over the lot file, so the file on disk matches what
                // is validated and sent.
                docXML.Save(arquivo_lote);

                // Validation runs after signing, so the signature element is also checked, against
                // the xmldsig schema added in ValidarXML.
                this.ValidarXML(docXML); 

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.EnviarLoteRpsEnvio(docXML, nfse);

                ProcessaRetorno(retorno, nfse, certificado);

                // A lot-situation query follows only when the response left no inconformity and no
                // verification code, for example after a success with just a protocol or after the
                // Aguardando state set for code E92.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                    new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
            }
        }

        /// <summary>
        /// Turns the raw response into status fields on nfse. If the response already holds an
        /// InfNfse element, it hands off to an RPS query. Otherwise it reads the protocol and date
        /// and marks success, and any Codigo elements turn that into an inconformity with one
        /// message line per code.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            // In this branch Situacao, NumeroProtocolo and DataRecebimento are not set here; only
            // the query is run.
            if (xmlRet.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
            else
            {
                if (xmlRet.GetElementsByTagName("Protocolo").Count > 0)
                    nfse.NumeroProtocolo = xmlRet.GetElementsByTagName("Protocolo")[0].InnerText;

                if (xmlRet.GetElementsByTagName("DataRecebimento").Count > 0)
                    nfse.DataRecebimento = Convert.ToDateTime(xmlRet.GetElementsByTagName("DataRecebimento")[0].InnerText);

                // Success is the default; it is replaced below as soon as any Codigo element
                // appears anywhere in the response.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                if (xmlRet.GetElementsByTagName("Codigo").Count > 0)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    string erro = string.Empty;
                    string mensagem = string.Empty;
                    string correcao = string.Empty;
                    // GetElementsByTagName matches Codigo at any depth, so every error entry in
                    // the response is counted, whatever element it is nested in.
                    int totalRegs = xmlRet.GetElementsByTagName("Codigo").Count;
                    for(int i = 0; i < totalRegs; i++)
                    {
                        erro = xmlRet.GetElementsByTagName("Codigo")[i].InnerText;
                        // Codigo and Mensagem are paired by position; fewer Mensagem elements than
                        // Codigo elements throws here. Correcao is read from the same parent as Codigo.
                        mensagem = xmlRet.GetElementsByTagName("Mensagem")[i].InnerText;
                        correcao = string.Empty;
                        // Correcao is optional per entry, so it is looked up under the Codigo's
                        // own parent and left empty when that parent has none.
                        XmlNodeList correcoes = ((XmlElement)xmlRet.GetElementsByTagName("Codigo")[i].ParentNode).GetElementsByTagName("Correcao");
                        if (correcoes.Count > 0)
                            correcao = correcoes[0].InnerText;

                        // SituacaoInfo is appended to, not reset, so any text already on the
                        // record stays in front; two codes yield two lines separated by a newline.
                        if (i > 0)
                            nfse.SituacaoInfo += System.Environment.NewLine;
                        nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, mensagem, correcao);
                    }

                    // erro still holds the last code from the loop, so E92 and E10/E010 are only
                    // acted on when they are the last code listed.
                    if (erro.Equals("E92"))
                    {
                        nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                        nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                    }

                    //tratar o codigo de retorno E010 para consultar a NFSe
                    if (erro.Equals("E10") || erro.Equals("E010"))
                    {
                        // Both the status text and the state are replaced here, discarding the
                        // error lines built above before the RPS query runs.
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }
            }
        }

        private void ValidarXML(XmlDocument docXML)
        {
            List<XMLHelper.SchemaXSD> schemas = new List<XMLHelper.SchemaXSD>();
            schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "http://www.abrasf.org.br/nfse.xsd", Xsd = Schemas.Rec_XSD.nfse_v2_04 });
            schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "", Xsd = Schemas.Rec_XSD.xmldsig_core_schema20020212 });
            XMLHelper.ValidarXML(docXML, schemas);
        }

        private GerarNfseEnvio GerarNfseEnvio(CAD_NFSe nfse)
        {
            // Gerar_Lista_tcRps must run first because it creates the infDps node that the
            // service, provider and taker helpers attach to.
            GerarNfseEnvio GerarNfseEnvio = new GerarNfseEnvio();

            tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(GerarNfseEnvio, nfse);
            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);

            return GerarNfseEnvio;
        }

        
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(GerarNfseEnvio GerarNfseEnvio, CAD_NFSe nfse)
        {
            tcDeclaracaoPrestacaoServico declaracaoPrestacaoServico = GerarNfseEnvio.Rps = new tcDeclaracaoPrestacaoServico();
            tcInfDeclaracaoPrestacaoServico infDps = declaracaoPrestacaoServico.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

            // NumeroLote 57 gives Id L_57; this is the Id attribute value the signature
            // references.
            infDps.Id = string.Format("L_{0}", nfse.NumeroLote.ToString());
            // A regime of 0 is still stored, but the Specified flag stays false, so the tag is
            // left out of the XML.
            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            //Todos os prestadores optantes do Simples Nacional deverão informar os dados referentes ao Regime Especial de Tributação no campo específico da nota fiscal. 
            //Havendo informação no campo RegimeEspecialTributacao, informar os demais campos diferentes de zero, caso contrário não informar as TAG's.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            int optSimplesNacional = 2; //Passar que não é optante quando tiver vazio
            // An empty or non-numeric value falls back to 2; "1" gives 1.
            optSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optSimplesNacional) ? optSimplesNacional : 2;

            infDps.OptanteSimplesNacional = Convert.ToSByte(optSimplesNacional);
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            // Competencia and DataEmissao take the current clock time, not any date held on nfse.
            infDps.Competencia = DateTime.Now;

            long numRps = ConversorHelper.Int(nfse.NumeroRPS);

            tcInfRps tcRps = infDps.Rps = new tcInfRps();
            tcRps.Id = string.Format("R_{0}", numRps.ToString());

            string _serierps = nfse.SerieRPS;

            int tipoRps = 1;
            tipoRps = int.TryParse(nfse.TipoRPS.ToString(), out tipoRps) ? tipoRps : 1;

            tcRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numRps.ToString(),
                Serie = _serierps,
                Tipo = Convert.ToSByte(tipoRps)
            };

            // NumeroRPS is written back in the same string form placed in the XML, so later
            // queries use the value that was sent.
            nfse.NumeroRPS = numRps.ToString();


            tcRps.DataEmissao = DateTime.Now;
            // Status is always 1 for every RPS built here.
            tcRps.Status = 1;

            return infDps;
        }

        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico valorServicos = servico.Valores = new tcValoresDeclaracaoServico();

            // Formatting to "0.00" and parsing back rounds each amount to two decimals, e.g.
            // 10.456 becomes 10.46; both steps use the current culture.
            valorServicos.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            valorServicos.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Each optional amount is emitted only when positive, so zero deductions and
            // retentions produce no tag.
            valorServicos.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            valorServicos.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valorServicos.ValorPisSpecified = nfse.PIS > 0;
            valorServicos.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valorServicos.ValorCofinsSpecified = nfse.Cofins > 0;
            valorServicos.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valorServicos.ValorInssSpecified = nfse.INSS > 0;
            valorServicos.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valorServicos.ValorIrSpecified = nfse.IRRF > 0;
            valorServicos.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valorServicos.ValorCsllSpecified = nfse.CSLL > 0;
            valorServicos.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            valorServicos.OutrasRetencoesSpecified = valorServicos.OutrasRetencoes > 0;

            // ResponsavelRetencao is 1 for "T" and 2 otherwise, but it only reaches the XML when
            // ISSQN_Retido is positive.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
                servico.ResponsavelRetencao = 1;
            else
                servico.ResponsavelRetencao = 2;

            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // With IncidenciaISSQN "D" the provider's own municipality is used; any other value
            // takes the separately stored incidence city.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;

            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valorServicos.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valorServicos.ValorIssSpecified = true;
            valorServicos.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            valorServicos.AliquotaSpecified = true;

            // For "D" the rate is dropped from the XML unless the provider's Simples Nacional
            // option is 1.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                valorServicos.AliquotaSpecified = false;

                if (infDps.OptanteSimplesNacional == 1)
                    valorServicos.AliquotaSpecified = true;
            }
               

            valorServicos.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valorServicos.DescontoIncondicionadoSpecified = valorServicos.DescontoIncondicionado > 0;

            // DescontoCondicionado is always zero, so its Specified flag is always false and the
            // tag never appears.
            valorServicos.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valorServicos.DescontoCondicionadoSpecified = valorServicos.DescontoCondicionado > 0;

            //Implementação específica para o tag Item_Lista_Servico        
            string _codServico = string.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));

            if (!Enum.IsDefined(typeof(Serializacao.tsItemListaServico), _codServico))
                throw new Exception("Lista de serviço inválida!");

            servico.ItemListaServico = (Serializacao.tsItemListaServico)Enum.Parse(typeof(Serializacao.tsItemListaServico), _codServico);

            int cnae = 0;
            // CNAE is emitted only when it parses as a positive integer; anything else leaves the
            // tag out.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = cnae;
                    servico.CodigoCnaeSpecified = true;
                }                
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            int exigibilidadeISS = 1;
            // ExigibilidadeISS is taken from Emi_NaturezaOperacao, with 1 when that value is not
            // numeric.
            exigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out exigibilidadeISS) ? exigibilidadeISS : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(exigibilidadeISS);

            return servico;
        }

        private tcIdentificacaoPessoaEmpresa Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcIdentificacaoPessoaEmpresa prestador = infDps.Prestador = new tcIdentificacaoPessoaEmpresa();
            tcCpfCnpj cpfcnpjPrestador = new tcCpfCnpj();
            cpfcnpjPrestador.Item = nfse.Emi_CPF_CNPJ;
            // The provider document is always labelled Cnpj, whatever its length.
            cpfcnpjPrestador.ItemElementName = Serializacao.ItemChoiceType.Cnpj;
            prestador.CpfCnpj = cpfcnpjPrestador;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        /// <summary>
        /// Fills the taker section. Identification is added only when a document is present, and
        /// the address always gets a number. The state must name a tsUf member exactly, or an
        /// exception is thrown.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.TomadorServico = new tcDadosTomador();
            
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoPessoaEmpresa()
                {
                    CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? Serializacao.ItemChoiceType.Cnpj : Serializacao.ItemChoiceType.Cpf, Item = nfse.Cli_CPF_CNPJ }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            tcEndereco enderecoTomador = new tcEndereco();
            enderecoTomador.Endereco = nfse.Cli_Logradouro;

            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                enderecoTomador.Numero = nfse.Cli_Numero;
            else
                enderecoTomador.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                enderecoTomador.Complemento = nfse.Cli_Complemento;

            enderecoTomador.Bairro = nfse.Cli_Bairro;
            enderecoTomador.CodigoMunicipio = nfse.Cli_Cod_Municipio;

            // Enum.IsDefined with a string is case-sensitive, so the state must match the member
            // name exactly, e.g. "SP" and not "sp".
            if (!Enum.IsDefined(typeof(Serializacao.tsUf), nfse.Cli_Estado))
                throw new Exception("Estado do cliente inválido!");

            enderecoTomador.Uf = (Serializacao.tsUf)Enum.Parse(typeof(Serializacao.tsUf), nfse.Cli_Estado);

            enderecoTomador.Cep = nfse.Cli_CEP;
            enderecoTomador.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            tomador.Item = enderecoTomador;

            return tomador;
        }
    }
}
