/*
 * Builds a single-RPS batch from a CAD_NFSe record, writes it to disk as XML, signs it, sends it
 * to the municipal web service and folds the response back into the same record. Transmitir_NFSe
 * drives this path. GeraLote fills the serialization tree, ProcessaRetorno reads the reply, and a
 * batch query follows when no verification code was obtained. The file on disk first holds the
 * unsigned batch and is then overwritten with the signed document. The builders and
 * ProcessaRetorno write values back onto nfse, and Transmitir_NFSe reads nfse.Situacao and
 * nfse.Codigo_Verificacao afterwards to decide whether another query is needed.
 */
using Jalritor.NFS_e.Entidade;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Betha_2_02.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Betha_2_02
{
    /// <summary>
    /// Betha 2.02 variant of Transmitir; the service settings given to the constructor go to the
    /// base class and later reach Transmissao through the inherited _servicoNfse.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }
        
        #region Gerando Arquivo para postar e Gerando e Assinando o Lote
        /// <summary>
        /// Gerando e Assinando o Lote
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Gerado class Lote
            // The batch is built before anything touches the disk, so an exception from the
            // builders, such as the missing nature-of-operation code in Gerar_Servico, leaves no
            // file behind.
            EnviarLoteRpsEnvio _ENVIARLOTERPSENVIO = GeraLote(nfse);
            #endregion

            #region Grava arquivo antes de assinar
            // The name joins note number and company code, e.g. note 150 of company 7 gives
            // nfse_lote_150_7.xml; FileMode.Create makes a resend of the same note overwrite the
            // earlier file.
            string __arquivoLoteOrigem = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string pathXml_Assinado = path_Arquivos.NFSe_Lote + "\\" + __arquivoLoteOrigem;
            System.Xml.Serialization.XmlSerializer xs = new System.Xml.Serialization.XmlSerializer(typeof(EnviarLoteRpsEnvio));
            System.IO.Stream fs = new System.IO.FileStream(pathXml_Assinado, System.IO.FileMode.Create);
            var s = new System.IO.StreamWriter(fs, System.Text.Encoding.UTF8);
            // Serialization writes directly to the file stream, and closing it before the
            // existence check lets the Load below read the finished content.
            xs.Serialize(fs, _ENVIARLOTERPSENVIO);
            fs.Close();
            #endregion

            #region Assinando o Arquivo, Enviando p/ Web Service, Consultando Lote
            // Signing, sending and querying all run only inside this check; if the file is absent
            // the method returns without touching nfse's status.
            if (System.IO.File.Exists(pathXml_Assinado))
            {
                XmlDocument xmlAssinar = new XmlDocument();
                xmlAssinar.PreserveWhitespace = false;
                xmlAssinar.Load(pathXml_Assinado);
                // ChildNodes[1] expects the XML declaration at index 0 and the root element at
                // index 1, so the character substitution works on the root's children.
                TextoHelper.SubstituiCaracteresHTML(xmlAssinar.ChildNodes[1].ChildNodes);
                // Removing the declaration leaves the document starting at the root element before
                // it is signed and sent.
                xmlAssinar.InnerXml = xmlAssinar.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                #region ASSINANDO O LOTE
                // These element names are paired with the "Id" attribute passed to Assinar,
                // matching the R-prefixed and L-prefixed Id values set in Gerar_Lista_tcRps and
                // Gerar_tcLoteRps.
                List<string> tags = new List<string>()
                        {
                            "InfDeclaracaoPrestacaoServico", "LoteRps"
                        };
                AssinarNFSe _AssinarNFSe = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps,null);
                xmlAssinar = _AssinarNFSe.Assinar(xmlAssinar, tags, "Id");
                // Saving over the unsigned file keeps the disk copy identical to what is
                // transmitted.
                xmlAssinar.Save(pathXml_Assinado);
                #endregion

                #region Transmissao
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xmlAssinar);
                #endregion

                #region Retorno da Efetivação do Lote de RPS
                // ProcessaRetorno sets Situacao and may already run a query that fills
                // Codigo_Verificacao, which the checks below depend on.
                ProcessaRetorno(xmlRetorno, nfse, certificado);
                #endregion

                #region Consulta Lote Rps
                // A second query is made only when the reply did not end as an inconformity and no
                // verification code was obtained; for example, an E92 reply sets Aguardando and
                // leads here.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade)
                {
                    if (string.IsNullOrEmpty(nfse.Codigo_Verificacao))// Se já não pegou o Código de Verificação, consulta novamente...
                    {
                        ConsultaNFSe _ConsNFSe = new ConsultaNFSe();
                        _ConsNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                    }
                }


                #endregion
            }
            #endregion
        }
        #endregion

        #region Processa Retorno
        /// <summary>
        /// Cleans the reply text, loads it and copies the first Protocolo and DataRecebimento onto
        /// nfse. Situacao starts as success and drops to Inconformidade when any Codigo element
        /// exists. GetElementsByTagName matches by name anywhere in the tree.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlretorno = new XmlDocument();
            xmlretorno.LoadXml(xmlRetorno);
            if (xmlretorno.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlretorno.GetElementsByTagName("Protocolo")[0].InnerText;
            if (xmlretorno.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlretorno.GetElementsByTagName("DataRecebimento")[0].InnerText);
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            #region Processando inconformidades, se existirem
            if (xmlretorno.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                int _numNodes = xmlretorno.GetElementsByTagName("Codigo").Count;
                // Each Codigo is paired with the Mensagem at the same index, while Correcao is
                // read only when at least i+1 exist. Lines are appended to whatever SituacaoInfo
                // already held, so two errors add two lines separated by NewLine.
                for (int i = 0; i < _numNodes; i++)
                {
                    codigo = xmlretorno.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlretorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (xmlretorno.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlretorno.GetElementsByTagName("Correcao")[i].InnerText;
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                #region Tratativas para evitar reenvio e duplicação na Prefeitura de Maceió
                // After the loop, codigo holds only the last error code, so these overrides look
                // at the final error alone; E92 replaces the accumulated error text with a waiting
                // message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // A code meaning the RPS was already imported is treated as success, and the note
                // is queried by RPS to load its data.
                if (codigo.Equals("E10") || codigo.Equals("E010")) //E10 = RPS ja importado
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe _ConsNFSe = new ConsultaNFSe();
                    _ConsNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
                #endregion
            }
            #endregion

            // A reply that already carries InfNfse also triggers a query by RPS; this runs even
            // after the E10 branch, so such a reply leads to two queries.
            if (xmlretorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                ConsultaNFSe _ConsNFSe = new ConsultaNFSe();
                _ConsNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }

        }

        #endregion

        #region Montando Lote/RPS
        /// <summary>
        /// The order matters because Gerar_Lista_tcRps creates the infDps object that the service,
        /// provider and taker sections are attached to.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();

            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);

            return enviarLoteRps;
        }

        /// <summary>
        /// The batch Id is "L" plus the lot number, e.g. lot "35" gives Id L35 and NumeroLote 35.
        /// The CPF/CNPJ is always tagged Cnpj, and QuantidadeRps 1 matches the one-element ListaRps
        /// built next.
        /// </summary>
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();
            string _numLote = nfse.NumeroLote;
            nfse.NumeroLote = _numLote.ToString();
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", _numLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = _numLote.ToString();
            enviarLoteRps.LoteRps.versao = "2.02";

            tcCpfCnpj cpfCnpj = new tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = cpfCnpj;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            enviarLoteRps.LoteRps.QuantidadeRps = 1; // Número de tags RPS dentro do Lote

            return enviarLoteRps.LoteRps;
        }


        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The RPS number is converted once, and that form is used for Id (R plus the number),
            // for IdentificacaoRps.Numero and for the value written back to nfse.NumeroRPS.
            int IDRps = ConversorHelper.Int(nfse.NumeroRPS);

            tcDeclaracaoPrestacaoServico[] lista = loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];

            tcDeclaracaoPrestacaoServico rps = new tcDeclaracaoPrestacaoServico();
            lista[0] = rps;

            tcInfDeclaracaoPrestacaoServico infDps = rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            infDps.Id = string.Format("R{0}", IDRps.ToString());

            tcInfRps infRps = infDps.Rps = new tcInfRps();

            string _serieRPS = nfse.SerieRPS;

            int _tipoRPS = 1;
            // TipoRPS is turned into text and parsed; anything non-numeric falls back to 1, and
            // Convert.ToSByte throws for values outside -128..127.
            _tipoRPS = (int.TryParse(nfse.TipoRPS.ToString(), out _tipoRPS) ? _tipoRPS : 1);

            infRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = IDRps.ToString(),
                Serie = _serieRPS,
                Tipo = Convert.ToSByte(_tipoRPS)
            };

            nfse.NumeroRPS = IDRps.ToString();

            // The emission date comes from the clock at build time, not from nfse, and is reused
            // as Competencia.
            infRps.DataEmissao = DateTime.Now;

            //RegimeEspecialTributacao
            //Ex.:
            // 1 – Microempresa Municipal - Statu: NAO USADO
            // 2 – Estimativa – Statu: NAO USADO
            // 3 – Sociedade de Profissionais - Statu: NAO USADO
            // 4 – Cooperativa – Statu: Usado apenas para Lei Complementar 116/2003 Art. 7º - 3.05 - Cessão de mão de obra, inclusive de empregados, avulsos, temporários e administração de mão de obra.
            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // The regime value is always filled, but its tag is emitted only when positive, so 0
            // omits it.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            // <OptanteSimplesNacional>
            // Opção de Simples Nacional: 1-Sim 2-Não 3-Integrante de Microempreendedor Individual
            int _optanteSimples = 2;
            // Text that is not numeric, such as an empty string, becomes 2; a value of 1 later
            // enables the ISS value and rate for local incidence.
            _optanteSimples = (int.TryParse(nfse.Emi_OptanteSimplesNacional, out _optanteSimples) ? _optanteSimples : 2);
            infDps.OptanteSimplesNacional = Convert.ToSByte(_optanteSimples);

            // <IncentivoFiscal>
            // Incentivo Fiscal: 1 - Sim 2 - Não
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);

            // Retorno tcInfRps
            infDps.Competencia = infRps.DataEmissao;
            infRps.Status = 1;

            return infDps;
        }


        /// <summary>
        /// Each amount goes through "{0:0.00}" and decimal.Parse, which rounds it to two places,
        /// e.g. 123.456 becomes 123.46. Most optional amounts are emitted only when the source
        /// value is positive.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosServico svc = infDps.Servico = new tcDadosServico();

            #region tcValoresDeclaracaoServico

            tcValoresDeclaracaoServico vsvc = svc.Valores = new tcValoresDeclaracaoServico();
            vsvc.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            vsvc.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            vsvc.ValorDeducoesSpecified = (nfse.Outras_Deducoes > 0 ? true : false);

            vsvc.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            vsvc.ValorPisSpecified = (nfse.PIS > 0 ? true : false);

            vsvc.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            vsvc.ValorCofinsSpecified = (nfse.Cofins > 0 ? true : false);

            vsvc.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            vsvc.ValorInssSpecified = (nfse.INSS > 0 ? true : false);

            vsvc.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            vsvc.ValorIrSpecified = (nfse.IRRF > 0 ? true : false);

            vsvc.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            vsvc.ValorCsllSpecified = (nfse.CSLL > 0 ? true : false);

            vsvc.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // This check uses the rounded value, so 0.004 becomes 0.00 and is omitted, while the
            // fields above compare the unrounded source values.
            vsvc.OutrasRetencoesSpecified = (vsvc.OutrasRetencoes > 0 ? true : false);

            //Apenas 1 e 2 são validos
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                svc.ResponsavelRetencao = (sbyte)1;
            }
            else
            {
                svc.ResponsavelRetencao = (sbyte)2;
            }

            // ResponsavelRetencao is always filled ("T" gives 1, any other value 2) but is emitted
            // only when ISSQN_Retido is positive.
            svc.ResponsavelRetencaoSpecified = (nfse.ISSQN_Retido > 0 ? true : false);

            //Município prestação do serviço.
            //codigoMunicipioIBGE 
            svc.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;

            // Incidence "D" uses the provider's own IBGE code; any other value uses the separate
            // incidence city code, and the tag is always emitted.
            svc.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE: nfse.CodCidadeIBGEIncidenciaISSQN;
            svc.MunicipioIncidenciaSpecified = true;

            //Retenção do ISSQN efetuada pelo prestador do serviço
            //1 - Sim 2 - Não
            svc.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            //Alíquota na que calcula o ISS.
            //Ex. 3% = 00.03
            vsvc.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            // The rate goes through the same two-decimal rounding as the amounts.
            vsvc.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));

            // For incidence "D", the ISS value and rate are sent only when OptanteSimplesNacional
            // is 1; for other incidence they are always sent.
            if (nfse.IncidenciaISSQN.ToUpper() == "D") //Dentro do Município
            {
                vsvc.ValorIssSpecified = false;
                vsvc.AliquotaSpecified = false;

                if (infDps.OptanteSimplesNacional == 1)
                {
                    vsvc.ValorIssSpecified = true;
                    vsvc.AliquotaSpecified = true;
                }
            }
            else
            {
                vsvc.ValorIssSpecified = true;
                vsvc.AliquotaSpecified = true;
            }

            vsvc.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            vsvc.DescontoIncondicionadoSpecified = (vsvc.DescontoIncondicionado > 0 ? true : false);

            // The conditional discount is fixed at zero, so its Specified flag always ends false.
            vsvc.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            vsvc.DescontoCondicionadoSpecified = (vsvc.DescontoCondicionado > 0 ? true : false);
            #endregion

            svc.ItemListaServico = nfse.Cod_Servico;// Código de Serviço na Prefeitura

            //Código do CNAE deve ser enviado no formato correto
            int _CNAE = 0;
            // Only a numeric, positive CNAE is copied into CodigoCnae.
            if (int.TryParse(nfse.Emi_CNAE, out _CNAE))
            {
                if (_CNAE > 0)
                {
                    svc.CodigoCnae = _CNAE;
                    svc.CodigoCnaeSpecified = true;
                }
            }
            svc.CodigoCnaeSpecified = false;


            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                svc.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // <Discriminacao>
            svc.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);


            // <Natureza de Operação>
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            // An empty code already threw above; text that is not numeric falls back to 1, and the
            // result goes into ExigibilidadeISS.
            int _NatOperacao = 1;
            _NatOperacao = (int.TryParse(nfse.Emi_NaturezaOperacao, out _NatOperacao) ? _NatOperacao : 1);
            svc.ExigibilidadeISS = Convert.ToSByte(_NatOperacao);

            return svc;
        }

        /// <summary>
        /// The provider is identified with the same CNPJ and municipal registration as the batch
        /// header.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prest = infDps.Prestador = new tcIdentificacaoPrestador();

            tcCpfCnpj cpf_cnpj = new tcCpfCnpj();
            cpf_cnpj.Item = nfse.Emi_CPF_CNPJ;
            cpf_cnpj.ItemElementName = ItemChoiceType.Cnpj;

            prest.CpfCnpj = cpf_cnpj;
            prest.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prest;
        }

        /// <summary>
        /// The taker identification is added only when a document is present; more than 11
        /// characters selects Cnpj, otherwise Cpf, e.g. 11 digits give Cpf and 14 give Cnpj.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.Tomador = new tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = (nfse.Cli_CPF_CNPJ.Count() > 11) ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco end = tomador.Endereco = new tcEndereco();
            end.Endereco = nfse.Cli_Logradouro;

            // A missing street number is sent as "1" rather than omitted.
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                end.Numero = nfse.Cli_Numero;
            else
                end.Numero = ("1");

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                end.Complemento = nfse.Cli_Complemento;
            end.Bairro = nfse.Cli_Bairro;
            end.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // The city code is always emitted, even when Cli_Cod_Municipio was never set.
            end.CodigoMunicipioSpecified = true;
            end.Uf = nfse.Cli_Estado;
            end.Cep = nfse.Cli_CEP;

            tcContato cont = new tcContato();
            // Formatting characters are stripped, e.g. "(11) 2222-3333" becomes "1122223333".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                cont.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty).Replace(" ", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // With several addresses separated by semicolons, only the first one is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] emails = nfse.Cli_email.Split((';'));
                    cont.Email = emails[0];
                }
                else
                {
                    cont.Email = nfse.Cli_email;
                }
            }

            // Contato is always attached, even when neither phone nor e-mail was filled.
            tomador.Contato = cont;

            return tomador;
        }
        #endregion

    }
}
