/*
 * Builds a GerarNfseEnvio request from a CAD_NFSe record, sends it and records the outcome on that
 * same record. Transmitir_NFSe drives the flow. GeraLoteNFSe fills the request through four
 * helpers, each hanging its part on the shared tcInfDeclaracaoPrestacaoServico node. The request
 * is serialized to a file in the batch folder, reloaded, stripped of namespace declarations,
 * signed when AssinarXML is set, saved again and posted through Transmissao. ProcessarRetorno then
 * sets Situacao and SituacaoInfo, fills the NFS-e number, verification code and date on success,
 * and copies the sent XML to the distribution folder.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IMP_2_04.Serializacao;
using Jalritor.NFS_e.IMP_2_04.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;

namespace Jalritor.NFS_e.IPM_2_04
{
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {

        }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            GerarNfseEnvio lote = GeraLoteNFSe(nfse);

            // The file name combines note number and company code, and FileMode.Create truncates
            // an existing file, so a resend of the same note overwrites the earlier batch file.
            String arqEnvio = String.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            String arqEnvioCompacto = path_Arquivos.NFSe_Lote + @"\" + arqEnvio;

            //Grava o arquivo Xml
            XmlSerializer serializer = new XmlSerializer(typeof(GerarNfseEnvio));

            Stream stExt = new FileStream(arqEnvioCompacto, FileMode.Create);
            StreamWriter stw = new StreamWriter(stExt, System.Text.Encoding.UTF8);
            serializer.Serialize(stExt, lote);
            stExt.Close();

            if (File.Exists(arqEnvioCompacto))
            {
                XmlDocument docXML = new XmlDocument();
                docXML.PreserveWhitespace = true;

                // Reloading from disk lets the following string replacements work on the
                // serialized text; each assignment to InnerXml reparses the whole document, so
                // each replacement must leave well-formed XML.
                docXML.Load(arqEnvioCompacto);

                //Retira as tags para poder assinar digitalmente
                docXML.InnerXml = docXML.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                docXML.InnerXml = docXML.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                docXML.InnerXml = docXML.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                docXML.InnerXml = docXML.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/nfse.xsd\"", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

                // Signing comes after all text edits, because any later change inside a signed
                // element would no longer match its signature; elements named "nfse" are signed,
                // with "id" as the reference attribute name.
                if(_servicoNfse.AssinarXML)
                {
                    List<string> tagsSigs = new List<string>();
                    tagsSigs.Add("nfse");

                    AssinarNFSe objAssinaXML = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps);
                    docXML = objAssinaXML.Assinar(docXML, tagsSigs, "id");
                }

                // Saved after signing so the file on disk matches exactly what is posted.
                docXML.Save(arqEnvioCompacto);

                Transmissao transmitir = new Transmissao(_servicoNfse, certificado);

                var retornoXML = transmitir.EnviarNFse(nfse.Emi_CodigoTOM, docXML);

                ProcessarRetorno(retornoXML, nfse, docXML);
            }
        }

        /// <summary>
        /// A response without an XML declaration is treated as a failure and stored verbatim in
        /// SituacaoInfo.
        /// </summary>
        private void ProcessarRetorno(string xmlRetorno, CAD_NFSe nfse, XmlDocument xmlEnvio)
        {


            if (xmlRetorno.Contains("<?xml"))
            {
                try
                {
                    // Trims the text so it starts at the ISO-8859-1 declaration; any exception
                    // thrown here is ignored and the untrimmed text is parsed instead.
                    xmlRetorno = TextoHelper.Substring(xmlRetorno, xmlRetorno.IndexOf("<?xml version='1.0' encoding='iso-8859-1'?>"));
                }
                catch
                {
                }
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                nfse.SituacaoInfo = xmlRetorno;
                return;
            }

            XmlDocument xRetorno = new XmlDocument();
            xRetorno.LoadXml(xmlRetorno);

            // Any Correcao element means rejection. Each Correcao text is appended to SituacaoInfo
            // with newlines between them; for "A" and "B", "A" + newline + "B" is added after
            // whatever SituacaoInfo already held.
            if (xRetorno.GetElementsByTagName("Correcao")[0] != null)
            {
                int contador = 0;

                foreach (XmlElement elem in xRetorno.GetElementsByTagName("Correcao"))
                {
                    if (contador > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += elem.InnerText;
                    contador++;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            }
            else
            {
                // On success both NumeroProtocolo and Codigo_Verificacao take the first
                // CodigoVerificacao element; a missing CodigoVerificacao, Numero or DataEmissao
                // element makes the [0] lookup null and the InnerText access throws.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                nfse.SituacaoInfo = "Processado com Sucesso";
                nfse.NumeroProtocolo = xRetorno.GetElementsByTagName("CodigoVerificacao")[0].InnerText;
                nfse.Codigo_Verificacao = xRetorno.GetElementsByTagName("CodigoVerificacao")[0].InnerText;
                nfse.NumeroNFSe = xRetorno.GetElementsByTagName("Numero")[0].InnerText;
                nfse.DataRecebimento = ConversorHelper.Date(xRetorno.GetElementsByTagName("DataEmissao")[0].InnerText);

                string nomeArq = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);

                Path_Arquivos paths = new Path_Arquivos();

                // The distribution file is the signed request document, named by the returned
                // NFS-e number and company code; the folder is created first if it does not exist.
                string arqRet = paths.NFSe_Distribuicao + @"\" + nomeArq;

                //Se o diretorio nao existe cria
                if (!Directory.Exists(paths.NFSe_Distribuicao))
                    Directory.CreateDirectory(paths.NFSe_Distribuicao);

                //Grava o arquivo Xml
                xmlEnvio.Save(arqRet);
            }
        }

        /// <summary>
        /// Gerar_ListaNFSe_tcRps must run first because it creates Rps and
        /// InfDeclaracaoPrestacaoServico, which the other three helpers attach to; their results
        /// live in that tree, so the root is all that is returned.
        /// </summary>
        private GerarNfseEnvio GeraLoteNFSe(CAD_NFSe nfse)
        {
            GerarNfseEnvio gerarNfseEnvios = new GerarNfseEnvio();

            tcInfDeclaracaoPrestacaoServico infNFSe = Gerar_ListaNFSe_tcRps(gerarNfseEnvios, nfse);
            tcDadosServico tcDService = Gerar_Servico(infNFSe, nfse);
            tcIdentificacaoPessoaEmpresa tcIdtcPrestador = Gerar_Prestador(infNFSe, nfse);
            tcDadosTomador tcTomador = Gerar_Tomador(infNFSe, nfse);

            return gerarNfseEnvios;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_ListaNFSe_tcRps(GerarNfseEnvio gerarNfseEnvios, CAD_NFSe nfse)
        {
            int numeroRps = ConversorHelper.Int(nfse.NumeroRPS);

            tcDeclaracaoPrestacaoServico declaracaoPS = gerarNfseEnvios.Rps = new tcDeclaracaoPrestacaoServico();
            tcInfDeclaracaoPrestacaoServico infDS = declaracaoPS.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

            // For NumeroRPS "15" the Id is "RPS_15".
            infDS.Id = string.Format("RPS_{0}", numeroRps.ToString());

            // Convert.ToSByte throws OverflowException for values above 127; the regime element is
            // flagged for output only when the value is above zero.
            infDS.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));

            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDS.RegimeEspecialTributacaoSpecified = true;

            int optanteSimplesNacional = 2;

            // TryParse sets the out value to 0 on failure, hence the ternary: "1" gives 1, while
            // an empty or non-numeric value gives the default 2.
            optanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional) ? optanteSimplesNacional : 2;

            infDS.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);

            infDS.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);

            if (!string.IsNullOrWhiteSpace(nfse.MensagemAdicional))
                infDS.InformacoesComplementares = nfse.MensagemAdicional;

            // Competencia is the moment of generation, not a date taken from the record.
            infDS.Competencia = DateTime.Now;

            return infDS;
        }

        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico tValuesDPS = servico.Valores = new tcValoresDeclaracaoServico();
            // Each amount is rounded to two decimals by formatting and parsing it back, both in
            // the current culture, so 10.456 becomes 10.46. Deductions and other retentions are
            // flagged for output only when positive; PIS, COFINS, INSS, IR and CSLL are always
            // flagged.
            tValuesDPS.ValorServicos = decimal.Parse(String.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            tValuesDPS.ValorDeducoes = decimal.Parse(String.Format("{0:0.00}", nfse.Outras_Deducoes));
            tValuesDPS.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            tValuesDPS.ValorPis = decimal.Parse(String.Format("{0:0.00}", nfse.PIS));
            tValuesDPS.ValorPisSpecified = true;
            tValuesDPS.ValorCofins = decimal.Parse(String.Format("{0:0.00}", nfse.Cofins));
            tValuesDPS.ValorCofinsSpecified = true;
            tValuesDPS.ValorInss = decimal.Parse(String.Format("{0:0.00}", nfse.INSS));
            tValuesDPS.ValorInssSpecified = true;
            tValuesDPS.ValorIr = decimal.Parse(String.Format("{0:0.00}", nfse.IRRF));
            tValuesDPS.ValorIrSpecified = true;
            tValuesDPS.ValorCsll = decimal.Parse(String.Format("{0:0.00}", nfse.CSLL));
            tValuesDPS.ValorCsllSpecified = true;
            tValuesDPS.OutrasRetencoes = decimal.Parse(String.Format("{0:0.00}", nfse.Outras_Retencoes));
            tValuesDPS.OutrasRetencoesSpecified = tValuesDPS.OutrasRetencoes > 0;


            // ResponsavelRetencao is 1 when the field is "T" (any case) and 2 otherwise, but it is
            // flagged for output only when some ISSQN is retained; ToUpper throws if the field is
            // null.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                servico.ResponsavelRetencao = 2;
            }

            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;
            // With incidence "D" both municipality fields take the issuer's IBGE code; any other
            // value uses the incidence city code.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.CodigoPais = "1058";
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            tValuesDPS.ValorIss = decimal.Parse(String.Format("{0:0.00}", nfse.ISSQN));
            tValuesDPS.Aliquota = decimal.Parse(String.Format("{0:0.00}", nfse.AliquotaISS));
            tValuesDPS.ValorIssSpecified = true;
            tValuesDPS.AliquotaSpecified = true;
            tValuesDPS.DescontoIncondicionado = decimal.Parse(String.Format("{0:0.00}", nfse.Desconto_Incondicional));
            tValuesDPS.DescontoIncondicionadoSpecified = true;
            tValuesDPS.DescontoCondicionado = decimal.Parse(String.Format("{0:0.00}", 0));
            tValuesDPS.DescontoCondicionadoSpecified = true;

            // Dots are removed from the service code, so "14.01" becomes "Item1401"; that name
            // must be a tsItemListaServico member or an exception stops the transmission.
            string itemServico = String.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));

            if (!Enum.IsDefined(typeof(tsItemListaServico), itemServico))
                throw new Exception("Lista de serviço inválida!");

            servico.ItemListaServico = (tsItemListaServico)Enum.Parse(typeof(tsItemListaServico), itemServico);

            int codigoCnae = 0;

            // CNAE is sent only when it parses to a positive integer; otherwise the element is
            // left unflagged.
            if (int.TryParse(nfse.Emi_CNAE, out codigoCnae))
            {
                if (codigoCnae > 0)
                {
                    servico.CodigoCnae = codigoCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }


            if (!String.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }
         
            servico.Discriminacao = UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // An empty nature of operation is rejected; a non-numeric value falls back to 1, and
            // the result becomes ExigibilidadeISS.
            if (String.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int naturezaOperacao = 1;

            naturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out naturezaOperacao) ? naturezaOperacao : 1;

            servico.ExigibilidadeISS = Convert.ToSByte(naturezaOperacao);

            return servico;
        }

        private tcIdentificacaoPessoaEmpresa Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcIdentificacaoPessoaEmpresa prestador = infDps.Prestador = new tcIdentificacaoPessoaEmpresa();

            tcCpfCnpj cpfCnpj = new tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            // More than 11 characters is taken as CNPJ, otherwise CPF, so 14 digits give Cnpj and
            // 11 give Cpf.
            cpfCnpj.ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf;

            prestador.CpfCnpj = cpfCnpj;

            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.TomadorServico = new tcDadosTomador();

            // Taker identification is added only when a CPF/CNPJ exists; name and address are
            // always sent.
            if (!String.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoPessoaEmpresa()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco tEndereco = new tcEndereco();
            tEndereco.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1".
            if (!String.IsNullOrEmpty(nfse.Cli_Numero))
                tEndereco.Numero = nfse.Cli_Numero;
            else
                tEndereco.Numero = "1";

            if (!String.IsNullOrEmpty(nfse.Cli_Complemento))
                tEndereco.Complemento = nfse.Cli_Complemento;

            tEndereco.Bairro = nfse.Cli_Bairro;
            tEndereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;

            // Enum.IsDefined is case-sensitive, so the state must match a tsUf member name
            // exactly, or an exception is thrown.
            if (!Enum.IsDefined(typeof(tsUf), nfse.Cli_Estado))
                throw new Exception("Estado do cliente inválido!");

            tEndereco.Uf = (tsUf)Enum.Parse(typeof(tsUf), nfse.Cli_Estado);
            tEndereco.Cep = nfse.Cli_CEP;
            tEndereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;

            tomador.Item = tEndereco;

            return tomador;
        }

    }
}
