/*
 * Builds an issuance request from a CAD_NFSe record, writes it as XML into the lot folder, sends
 * it through Transmissao and copies the reply into the record's status fields. GeraLote runs the
 * builders in a fixed order. Gerar_Lista_tcRps creates the one tcDeclaracaoPrestacaoServico, and
 * Gerar_Servico, Gerar_Prestador and Gerar_Tomador fill that same object. Gerar_Servico reads the
 * OptanteSimplesNacional value that Gerar_Lista_tcRps sets, so the list step must run first. After
 * the reply is parsed, the record may also be refreshed through ConsultaNFSe by RPS.
 */
using Jalritor.NFS_e.Entidade;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;


namespace Jalritor.NFS_e.Agile_1_0
{
    /// <summary>
    /// Agile 1.0 transmitter; it uses _servicoNfse, set through the base constructor, for the
    /// unidade gestora and for the Transmissao web call.
    /// </summary>
    class TransmitirNFSe: Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse){}
                
        /// <summary>
        /// Returns nothing; every outcome is written onto nfse (Situacao, SituacaoInfo, protocol,
        /// number, dates), so callers read the record afterwards.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            GerarNfseEnvio loteRps = GeraLote(nfse);

            // For example, NumeroNota 15 and CodEmpresas 2 give "nfse_lote_15_2.xml";
            // FileMode.Create below overwrites a file with the same name.
            string nomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivo = path_Arquivos.NFSe_Lote + "\\" + nomeArquivo;

            XmlSerializer serializer = new XmlSerializer(typeof(GerarNfseEnvio));
            Stream fs = new FileStream(arquivo, FileMode.Create);
            var writer = new StreamWriter(fs, Encoding.UTF8);
            // Serializes straight to the FileStream, which must be closed before the file is
            // reopened and loaded below.
            serializer.Serialize(fs, loteRps);
            fs.Close();

            // If the file is not found, nothing is sent and nfse is left unchanged.
            if (System.IO.File.Exists(arquivo))
            {
                XmlDocument docXmlAssinado = new XmlDocument();
                docXmlAssinado.PreserveWhitespace = false;
                // Loading with PreserveWhitespace false drops insignificant whitespace, so the
                // document sent and saved differs in layout from the serializer's output.
                docXmlAssinado.Load(arquivo);
                // Removes the XML declaration only when its text matches exactly; a declaration
                // with other attributes stays in place.
                docXmlAssinado.InnerXml =                    
                    docXmlAssinado.InnerXml.Replace("<?xml version=\"1.0\"?>", "");
                                           
                docXmlAssinado.Save(arquivo);                

                Transmissao wsTransmissao = new Transmissao(_servicoNfse, certificado);
                string xml = wsTransmissao.EnviarLoteRpsEnvio(docXmlAssinado, certificado);
                
                // The reply string goes to ProcessaRetorno, which sets Situacao and may clear or
                // fill the fields that the check below reads.
                ProcessaRetorno(xml, nfse, certificado);
                
                // Queries by RPS when the reply was not an error and gave no verification code.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);                    
                }
            }    
        }

        /// <summary>
        /// Reads the reply by tag name anywhere in the document. When several elements share a
        /// name, the first one is used, except in the error loop.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            //Ajustes de retorno
            XmlDocument xmlDocumentRetorno = new XmlDocument();
            // LoadXml throws on a reply that is not well-formed once cleaned, and that exception
            // passes up out of Transmitir_NFSe.
            xmlDocumentRetorno.LoadXml(xmlRetorno);
            //Numero e codigo de verificação da NFSe(Convertida)
            if (xmlDocumentRetorno.GetElementsByTagName("CodigoAutenticidade").Count > 0)
            {
                nfse.NumeroProtocolo = xmlDocumentRetorno.GetElementsByTagName("CodigoAutenticidade")[0].InnerText;
                // Only for this municipality code is the NFSe number taken from the first "Numero"
                // node that XMLHelper.FindNode returns, and it replaces NumeroNFSe only when
                // non-empty.
                if (nfse.Emi_Cod_MunicipioIBGE == 5108501)
                {

                    string nNFSeGaspar = XMLHelper.FindNode(xmlDocumentRetorno.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(nNFSeGaspar))
                        nfse.NumeroNFSe = nNFSeGaspar;
                }
            }

            if (xmlDocumentRetorno.GetElementsByTagName("DataEmissao").Count > 0 &&
                !string.IsNullOrEmpty( xmlDocumentRetorno.GetElementsByTagName("DataEmissao")[0].InnerText)) {
                // Convert.ToDateTime parses with the current culture; an empty DataEmissao leaves
                // DataRecebimento unchanged.
                nfse.DataRecebimento = Convert.ToDateTime(xmlDocumentRetorno.GetElementsByTagName("DataEmissao")[0].InnerText);
            }
                // Success is assumed first and is overridden below only when error codes arrive
                // without a CodigoAutenticidade.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            //Retorna código de erro quando ocorrer algum problema.
            if (xmlDocumentRetorno.GetElementsByTagName("Codigo").Count > 0 &&
                xmlDocumentRetorno.GetElementsByTagName("CodigoAutenticidade").Count == 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigoErro = string.Empty, mensagemRetorno = string.Empty, correcao = string.Empty;
                // Each Codigo is paired with the Mensagem and Correcao at the same index; Correcao
                // is optional and becomes empty when there are fewer of them.
                for (int i = 0, limite = xmlDocumentRetorno.GetElementsByTagName("Codigo").Count; i < limite; i++)
                {
                    codigoErro = xmlDocumentRetorno.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagemRetorno = xmlDocumentRetorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (xmlDocumentRetorno.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlDocumentRetorno.GetElementsByTagName("Correcao")[i].InnerText;

                    // Lines are appended to the existing SituacaoInfo, with a newline before every
                    // error after the first.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErro, mensagemRetorno, correcao);
                }

                // codigoErro now holds the last code only. For example, errors E01 then E92 set
                // Aguardando, while E92 then E01 stays Inconformidade.
                if (codigoErro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }


                // These codes turn the error into success, replace the collected error text and
                // trigger a query by RPS straight away.
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010") || codigoErro.Equals("E78"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }                
            }
        }

        /// <summary>
        /// Calls the builders in an order that matters, because later steps read values set by
        /// earlier ones on the same object.
        /// </summary>
        private GerarNfseEnvio GeraLote(CAD_NFSe nfse)
        {
            //Inicializa o Lote de Rps
            var loteRps = new GerarNfseEnvio();            
            //Gera as informações do lote
            var tcLoteRps = Gerar_tcLoteRps(loteRps, nfse);
            //Gera a lista de Rps do lote.
            var listarps = Gerar_Lista_tcRps(tcLoteRps, nfse);
            //Gera o serviço da Nota
            Gerar_Servico(listarps, nfse);

            //Gera o Prestador
            Gerar_Prestador(listarps, nfse);

            //Gera o Tomador
            Gerar_Tomador(listarps, nfse);

            return loteRps;
        }

        /// <summary>
        /// Only sets UnidadeGestora from the service configuration and returns the same request
        /// object.
        /// </summary>
        private GerarNfseEnvio Gerar_tcLoteRps(GerarNfseEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.UnidadeGestora = _servicoNfse.UnidadeGestora;

            return enviarLoteRps;            
        }

        /// <summary>
        /// Gera a lista de Rps
        /// </summary>
        private tcDeclaracaoPrestacaoServico Gerar_Lista_tcRps(GerarNfseEnvio loteRps, CAD_NFSe nfse)
        {
            var numeroRPS = ConversorHelper.Int(nfse.NumeroRPS);

            //Lista de Rps
            var lstRps = loteRps.DeclaracaoPrestacaoServico = new tcDeclaracaoPrestacaoServico();

            // The Rps block with its identification and emission date is left out entirely for
            // this municipality code.
            if(nfse.Emi_Cod_MunicipioIBGE != 5108501)
            {
                lstRps.Rps = new tcRps();
                //Identificação do Rps
                lstRps.Rps.IdentificacaoRps = new tcIdentificacaoRps();
                // ItemsElementName and Items are parallel arrays, so the three values below must
                // stay in the order Numero, Serie, Tipo.
                lstRps.Rps.IdentificacaoRps.ItemsElementName = new ItemsChoiceType3[] { ItemsChoiceType3.Numero, ItemsChoiceType3.Serie, ItemsChoiceType3.Tipo };
                List<string> itens = new List<string>();
                itens.Add(nfse.NumeroRPS);
                // This municipality code always sends the series text "Unica" instead of SerieRPS.
                if(nfse.Emi_Cod_MunicipioIBGE == 5107602)
                {
                    itens.Add("Unica");
                }
                else
                {
                    itens.Add( nfse.SerieRPS);
                }
                // TipoRPS 1 sends "-2"; any other value sends "-4".
                itens.Add(nfse.TipoRPS == 1? "-2" : "-4");
                lstRps.Rps.IdentificacaoRps.Items = itens.ToArray();
                //Dia e hora de emissão.
                lstRps.Rps.DataEmissao = nfse.DataEmissao;
            }

            // 1 - Micro Empresa de Pequeno Porte (Optante pelo Simples Nacional)
            var optanteSimples = 0;
            // Only the exact string "1" counts as optant; any other value, including null, gives
            // 0.
            optanteSimples = nfse.Emi_OptanteSimplesNacional == "1" ? optanteSimples = 1 : 0;

            lstRps.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);
            lstRps.OptanteMEISimei = 0;


            //Exigibilidade do ISSQN
            lstRps.ExigibilidadeISSQN = new tcExigibilidadeISSQN();
            int _intnaoretido = -1;
            // A numeric NaturezaOperacao such as "3" is sent as "3"; anything that does not parse
            // sends "-1".
            lstRps.ExigibilidadeISSQN.Codigo = int.TryParse(nfse.Emi_NaturezaOperacao, out _intnaoretido) ? _intnaoretido.ToString() : "-1";

            lstRps.MunicipioIncidencia = new tcIdentificacaoMunicipioIncidencia();
            // "D" in either case selects the issuer's municipality; any other value selects the
            // incidence city. A null IncidenciaISSQN makes ToUpper throw.
            lstRps.MunicipioIncidencia.CodigoMunicipioIBGE = nfse.IncidenciaISSQN.ToUpper() == "D" ?
                nfse.Emi_Cod_MunicipioIBGE.ToString() : nfse.CodCidadeIBGEIncidenciaISSQN.ToString();

            //Responsavel ISSQN - 1 - Recolhimento Normal  2 - Com Suspensão da Exigibilidade
            lstRps.ResponsavelISSQN = new tcResponsavelISSQN();
            // Any retained ISSQN above zero sends "-1"; zero or negative sends "-3".
            if (nfse.ISSQN_Retido > 0)
            {
                lstRps.ResponsavelISSQN.Codigo = "-1";
            }
            else
            {
                lstRps.ResponsavelISSQN.Codigo = "-3";
            }


            // Exactly one activity field is filled: the service item for most municipalities, the
            // CNAE for this one.
            if (nfse.Emi_Cod_MunicipioIBGE != 5108501)
            {
                lstRps.ItemLei116AtividadeEconomica = nfse.Cod_Servico;
            }
            else
            {
                lstRps.CodigoCnaeAtividadeEconomica = nfse.Emi_CNAE;
            }

            return lstRps;
        }

        /// <summary>
        /// Fills values on the same object that Gerar_Lista_tcRps created and returns it.
        /// </summary>
        private tcDeclaracaoPrestacaoServico Gerar_Servico(tcDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            var servico = infRps;

            servico.Versao = "1.00";

            servico.ValorServicos = nfse.Valor_Total_Servicos;
            servico.ValorDescontos = nfse.Valor_Total_Desconto;            
            servico.ValorPis = nfse.PIS;
            // With XmlSerializer, a false ...Specified flag leaves the element out, so zero or
            // negative taxes are not sent.
            servico.ValorPisSpecified = nfse.PIS > 0 ? true : false;
            servico.ValorCofins = nfse.Cofins;
            servico.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
            servico.ValorInss = nfse.INSS;
            servico.ValorInssSpecified = nfse.INSS > 0 ? true : false;
            servico.ValorIrrf = nfse.IRRF;
            servico.ValorIrrfSpecified = nfse.IRRF > 0 ? true : false;
            servico.ValorCsll = nfse.CSLL;
            servico.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;
            servico.ValorOutrasRetencoes = nfse.Outras_Retencoes;
            servico.ValorBaseCalculoISSQN = nfse.Base_Calculo;
            // The calculation base is always sent, even when it is zero.
            servico.ValorBaseCalculoISSQNSpecified = true;
            servico.AliquotaISSQN = nfse.AliquotaISS;
            servico.AliquotaISSQNSpecified = nfse.AliquotaISS > 0 ? true : false;
            servico.ValorISSQNCalculado = nfse.ISSQN_Retido;
            servico.ValorLiquido = nfse.Valor_Total_Liquido;            
            servico.ISSQNRetido = (nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(0));            
            servico.ValorOutrasRetencoes = nfse.Outras_Retencoes;


            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                // A service code requires a special regime above 1; for example, "3" is sent as
                // "-3", while "1", "0" or a value that does not parse throws.
                if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) <= 1)
                {
                    throw new NFSeCustomException("Codigo de identificação do Regime Especial de Tributação inválido.");
                }

                    servico.RegimeEspecialTributacao = new tcRegimeEspecialTributacao();
                    int regimeEspecial = ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) * -1;
                    servico.RegimeEspecialTributacao.Codigo = regimeEspecial.ToString();
            }

            //---Listagem de Serviços
            var listaServico = servico.ListaServico = new tcDadosServico[nfse.ItensNota.Count()];
            int count = 0;

            foreach (CAD_NFSeItem item in nfse.ItensNota)
            {
                listaServico[count] = new tcDadosServico();
                // Each item sends its unit value as ValorServico, together with its own discount
                // and quantity.
                listaServico[count].ValorServico = item.ValorUnitario;
                listaServico[count].ValorDesconto = item.ValorDesconto;
                listaServico[count].Quantidade = item.Quantidade;
                listaServico[count].Discriminacao = item.DescricaoItem;
                int cnae = 0;
                // When the CNAE does not parse, neither CodigoCnae nor ItemLei116 is set for the
                // item.
                if (int.TryParse(TextoHelper.SomenteNumeros(nfse.Emi_CNAE), out cnae))
                {
                    // A CNAE above zero (for example 6201500) is sent only for Simples optants
                    // outside this municipality; otherwise the service item code is used.
                    if (cnae > 0 && servico.OptanteSimplesNacional==1 && nfse.Emi_Cod_MunicipioIBGE != 5108501)
                    {                        
                        listaServico[count].CodigoCnae = cnae.ToString();
                    }
                    else
                    {
                        listaServico[count].ItemLei116 = nfse.Cod_Servico;
                    }
                }

                ++count;
            }
            return servico;
        }
        
        private tcIdentificacaoPrestador Gerar_Prestador(tcDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            var prestador = infRps.IdentificacaoPrestador = new tcIdentificacaoPrestador();
            // The company's NFSe token goes into the choice Item, alongside the CPF/CNPJ and the
            // municipal registration.
            prestador.Item = nfse.TokenNFSeEmpresa;
            // Length is counted over the raw string: 14 characters select Cnpj, and 11 or fewer
            // select Cpf.
            prestador.CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        /// <summary>
        /// Gera o Tomador
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            var tomador = infRps.DadosTomador = new tcDadosTomador();

            // The buyer's identification block is created only when a CPF/CNPJ exists; name,
            // address and contact are sent in every case.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador
                {
                    CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Cli_CPF_CNPJ }
                };
                tomador.IdentificacaoTomador.InscricaoMunicipal = nfse.Cli_Inscricao_Municipal;
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            tomador.InscricaoEstadual = nfse.Cli_Inscricao_Estadual;
            tomador.LocalEndereco = 1;
            var endereco = new tcEndereco();
            endereco.Logradouro = nfse.Cli_Logradouro;
            // The street type is always sent as "Rua", and an empty street number is sent as "1".
            endereco.TipoLogradouro = "Rua";

            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;
            endereco.Pais = new tcIdentificacaoPais();
            // The country code is fixed, so every buyer address carries the same country.
            endereco.Pais.CodigoPaisBacen = "01058";
            endereco.Municipio = new tcIdentificacaoMunicipio();
            endereco.Municipio.CodigoMunicipioIBGE = nfse.Cli_Cod_Municipio.ToString();
            endereco.Municipio.Descricao = nfse.Cli_Municipio;
            endereco.Cep = nfse.Cli_CEP;
            tomador.Item = endereco;

            var contato = new tcContato();
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "");
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // For several addresses, only the first is sent, so "a@x;b@y" sends "a@x".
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
            // The contact object is attached even when neither phone nor e-mail was set.
            tomador.Contato = contato;

            return tomador;
        }
    }
}
