/*
 * Builds a one-RPS batch request from a CAD_NFSe record, writes it to an XML file, signs it with
 * the given certificate, sends it, and records the outcome back on the same record.
 * Transmitir_NFSe drives the flow. GeraLote builds the object tree in a fixed order: batch header,
 * then the single declaration, then its service, provider and taker parts. ProcessaRetorno reads
 * the reply and sets Situacao, SituacaoInfo and the protocol fields. It may also start a
 * ConsultaNFSe query. The record is changed along the way: NumeroLote and NumeroRPS are rewritten
 * during building and read again later.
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
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Digifred_2_2
{
    /// <summary>
    /// Batch transmitter for the Digifred 2.2 layout, built on the shared Transmitir base, which
    /// supplies _servicoNfse for Transmissao.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// Only forwards the service configuration to the base class, which keeps it for use in
        /// Transmitir_NFSe.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { }

        /// <summary>
        /// Builds, saves, signs and sends the batch, then parses the reply. If the reply leaves the
        /// note neither in Inconformidade nor holding a verification code, the batch is queried
        /// once more.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {         
            // GeraLote runs before any file is written, so a missing natureza de operação
            // exception in Gerar_Servico stops the call with no file on disk.
            Serializacao.servico_nfse.EnviarLoteRpsEnvio enviarLote = GeraLote(nfse);
            // The file name joins the note number and company code, so resending the same note
            // overwrites its earlier batch file.
            string arqName = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arq = path_Arquivos.NFSe_Lote + "\\" + arqName;

            #region Ajusta XML
            System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.Digifred_2_2.Serializacao.servico_nfse.EnviarLoteRpsEnvio));
            // FileMode.Create truncates any existing file. The stream is closed before the
            // XmlDocument loads the path, so the file is complete and not locked when read.
            System.IO.Stream fs = new System.IO.FileStream(arq, System.IO.FileMode.Create);
            System.IO.StreamWriter t = new System.IO.StreamWriter(fs, System.Text.Encoding.UTF8);
            x.Serialize(fs, enviarLote);
            fs.Close();
            #endregion
            
            // Signing and sending happen only if the serialized file exists on disk.
            if (File.Exists(arq))
            {
                XmlDocument xmlDocAssinado = new XmlDocument();
			    // Whitespace is discarded on load, so the document that is signed, saved and sent
			    // carries no indentation nodes.
			    xmlDocAssinado.PreserveWhitespace = false;
			    xmlDocAssinado.Load (arq);

                //Alterado xml de envio de lote para formatação CDATA para caracteres especiais.
                TextoHelper.SubstituiCaracteresHTML(xmlDocAssinado.ChildNodes[1].ChildNodes);

                // These are the elements whose Id attributes GeraLote set: "R" plus the RPS number
                // on the declaration and "L" plus the batch id on LoteRps.
                List<string> nodesLoteRps = new List<string>() { "InfDeclaracaoPrestacaoServico", "LoteRps" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDocAssinado = assinar.Assinar(xmlDocAssinado, nodesLoteRps, "Id");
                // Overwrites the unsigned file with the signed document, so the file on disk
                // matches what is sent.
                xmlDocAssinado.Save(arq);

                Transmissao Transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = Transmissao.EnviarLoteRpsEnvio(xmlDocAssinado);               
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // Skipped when ProcessaRetorno found errors, or when one of its own queries
                // already filled Codigo_Verificacao.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))                    
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
            }
        }

        #region NFSe Digifred
        /// <summary>
        /// Turns the service reply into state on nfse. It starts from success and lets any Codigo
        /// element downgrade that result. The last error code can then re-upgrade it to Aguardando
        /// or to success. An InfNfse element triggers a query by RPS.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            #region Validação
            // The reply is cleaned before LoadXml. LoadXml throws an XmlException on malformed
            // text, and that exception leaves this method.
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);
            #endregion
            #region Sucesso          

            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            // Convert.ToDateTime uses the current culture to parse the text.
            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Set before the error scan. With no Codigo element in the reply, the note stays
            // Processado_Com_Sucesso.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //######################
            //###### Erros gerais 
            //######################
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string codigoErro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;


                // Codigo, Mensagem and Correcao are matched by position. Each Codigo is expected
                // to have a Mensagem at the same index, while Correcao may be absent and then
                // becomes empty.
                for (int i = 0, j = xmlDoc.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    codigoErro = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    // Errors are appended one per line to SituacaoInfo after its existing text,
                    // with no separator before the first one.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErro, mensagem, correcao);
                }
                
                // Only the last error code in the list is tested here. Example: replies E160 then
                // E92 give Aguardando, but E92 then E160 leave Inconformidade.
                if (codigoErro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // For E10 or E010 the status is forced back to success and the note is queried by
                // RPS. If the reply also holds InfNfse, the block below queries again.
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            // Runs whether or not errors were found.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }

            #endregion
        }

        /// <summary>
        /// Gera o lote de RPSs para o envio
        /// </summary>
        /// <returns></returns>
        private Serializacao.servico_nfse.EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            // Only this root is returned. Each Gerar_ method below attaches its part to the tree,
            // and the return values of the last three are not used here.
            Serializacao.servico_nfse.EnviarLoteRpsEnvio lote = new Serializacao.servico_nfse.EnviarLoteRpsEnvio();

            //Pega os dados do cabeçalho do lote
            Serializacao.servico_nfse.tcLoteRps loteRps = Gerar_tcLoteRps(lote, nfse);

            //Pega a lista que vai dentro do lote            
            Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);

            return lote;
        }

        /// <summary>
        /// Fills the batch header. It also rewrites nfse.NumeroLote to the shortened id, so later
        /// reads of the record see the sent value.
        /// </summary>
        private Serializacao.servico_nfse.tcLoteRps Gerar_tcLoteRps(Serializacao.servico_nfse.EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new Serializacao.servico_nfse.tcLoteRps();

            string ide;
            // Keeps the first two characters and everything from index 8 on. Example: "1200000057"
            // becomes "12" + "57" = "1257". A value shorter than 8 characters makes Substring
            // throw ArgumentOutOfRangeException.
            ide = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);
            nfse.NumeroLote = ide.ToString();

            // The "L" prefix gives an Id attribute value that the signing step points to.
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", ide.ToString());
            enviarLoteRps.LoteRps.NumeroLote = ide.ToString();
            enviarLoteRps.LoteRps.versao = "2.02";


            Serializacao.servico_nfse.tcCpfCnpj cpfcnpj = new Serializacao.servico_nfse.tcCpfCnpj();
            cpfcnpj.Item = nfse.Emi_CPF_CNPJ;
            // The issuer document is always tagged as Cnpj, whatever its length.
            cpfcnpj.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = cpfcnpj;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            //Nesse código é gerada uma lista por vez, caso seja necessário alterar para enviar mais de um por vez
            //basta já fazer um metodo que buscar varios no banco e colocar aqui a quantidade de rps que será enviado.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;


            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Creates the single-entry ListaRps and its declaration, then returns the declaration so
        /// the caller can attach service, provider and taker.
        /// </summary>
        private Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(Serializacao.servico_nfse.tcLoteRps loteRps, CAD_NFSe nfse)
        {   
            // The integer form is used for the Id, for the RPS number, and is written back to
            // nfse.NumeroRPS so later queries use the same text.
            int NumRps = ConversorHelper.Int(nfse.NumeroRPS); 

            //Gerar Lista servico tcrps
            Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico[] tcrpsServico = loteRps.ListaRps = new Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico[1];
            Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico tcrpsItem = new Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico();
            tcrpsServico[0] = tcrpsItem;
            Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps = tcrpsItem.InfDeclaracaoPrestacaoServico = new Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico();

            infDps.Id =   string.Format("R{0}", NumRps.ToString()) ;

            Serializacao.servico_nfse.tcInfRps infRps = infDps.Rps = new Serializacao.servico_nfse.tcInfRps();

            string Serie = nfse.SerieRPS;
            int Tipo = 1;
            // Any TipoRPS whose string form is not an integer falls back to type 1.
            Tipo = int.TryParse(nfse.TipoRPS.ToString(), out Tipo) ? Tipo : 1;

            infRps.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps()
            {
                Numero = NumRps.ToString(),
                Serie = Serie,
                Tipo = Convert.ToSByte(Tipo)
            };
            nfse.NumeroRPS = NumRps.ToString();

            // The emission date is the moment of building, not a date stored on the record.
            // Competencia copies it.
            infRps.DataEmissao = DateTime.Now;
            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // The special regime element is emitted only for codes above zero. Code 0 is still
            // assigned but left out by XmlSerializer.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified= true;
            int optantePrestador = 2;
            // A non-numeric Simples Nacional flag defaults to 2.
            optantePrestador = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optantePrestador) ? optantePrestador : 2;
            infDps.OptanteSimplesNacional = Convert.ToSByte(optantePrestador);
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            infDps.Competencia = infRps.DataEmissao;
            infRps.Status = 1;

            return infDps;

        }

        /// <summary>
        /// Fills values, ISS rules, codes and description. Each optional element is emitted only
        /// when its ...Specified flag is true, which is how XmlSerializer treats such pairs.
        /// </summary>
        private Serializacao.servico_nfse.tcDadosServico Gerar_Servico(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Valores geral
            Serializacao.servico_nfse.tcDadosServico servico = infDps.Servico = new Serializacao.servico_nfse.tcDadosServico();
            Serializacao.servico_nfse.tcValoresDeclaracaoServico valores = servico.Valores = new Serializacao.servico_nfse.tcValoresDeclaracaoServico();
            // Formatting with "0.00" and parsing back rounds to two decimals in the current
            // culture. Example: 10.456 becomes "10.46" and then 10.46.
            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));

            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
            valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = nfse.PIS > 0 ? true : false;
            valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
            valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = nfse.INSS > 0 ? true : false;
            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;

            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // This flag checks the rounded value, while the ones above check the raw record
            // fields. A raw 0.004 is therefore left out here.
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes> 0 ? true : false;


            // "T" (any case) gives 1 and every other value gives 2. ToUpper throws if
            // ResponsavelRetencaoISSQN is null.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                servico.ResponsavelRetencao = 2;
            }
            // The retention responsible is sent only when some ISSQN was retained.
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0 ? true : false;

            servico.CodigoMunicipio = nfse.Cli_Cod_Municipio;

            // "D" takes the issuer's IBGE code; any other value takes the separate incidence city
            // code.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            servico.MunicipioIncidenciaSpecified = true;
            // The retained flag is 1 when ISSQN_Retido is positive and 2 otherwise. The block
            // below reads it.
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));

            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                //Não exibi Percentual nem valor do ISSQN em caso de Incidência = Dentro do Município 
                valores.ValorIssSpecified = false;
                valores.AliquotaSpecified = false;
                // A Simples Nacional optant (1) with retained ISS (1) still shows value and rate
                // under in-city incidence.
                if (infDps.OptanteSimplesNacional == 1 && servico.IssRetido == 1)
                {
                    //Neste caso é Simples Deciado sobre ISSQN
                    valores.ValorIssSpecified = true;
                    valores.AliquotaSpecified = true;
                }
            }
            else
            {
                //Caso não forem do município exibi dados
                valores.ValorIssSpecified = true;
                valores.AliquotaSpecified = true;
            }

            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
            // The conditional discount is always zero, so its flag always ends up false.
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;

            servico.ItemListaServico = nfse.Cod_Servico;

            int cnae = 0;
            // CNAE is sent only when it parses as an integer above zero. Text or zero leaves it
            // out.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = cnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }
            
            //servico.CodigoTributacaoMunicipio, enviar somente se preenchido
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // This check comes after most fields are set, but the exception still leaves GeraLote
            // before anything is written or sent.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");


            int naturezaOp = 1;
            // A non-empty but non-numeric natureza falls back to exigibilidade 1.
            naturezaOp = int.TryParse(nfse.Emi_NaturezaOperacao, out naturezaOp) ? naturezaOp : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(naturezaOp);

            return servico;
        }

        /// <summary>
        /// The provider repeats the issuer CNPJ and municipal registration from the batch header,
        /// again tagged as Cnpj.
        /// </summary>
        private Serializacao.servico_nfse.tcIdentificacaoPrestador Gerar_Prestador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Dados Prestador
            Serializacao.servico_nfse.tcIdentificacaoPrestador prestador = infDps.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();

            Serializacao.servico_nfse.tcCpfCnpj CpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj();

            CpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            CpfCnpj.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            prestador.CpfCnpj = CpfCnpj;

            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        /// <summary>
        /// Fills the taker. Identification is added only when a CPF/CNPJ exists, while the address
        /// and contact are always attached.
        /// </summary>
        private Serializacao.servico_nfse.tcDadosTomador Gerar_Tomador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Dados tomador
            Serializacao.servico_nfse.tcDadosTomador tomador = infDps.Tomador = new Serializacao.servico_nfse.tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                // Length decides the tag: more than 11 characters is Cnpj, otherwise Cpf. A
                // formatted CPF with dots and dash has 14 characters and would be tagged Cnpj.
                tomador.IdentificacaoTomador = new Serializacao.servico_nfse.tcIdentificacaoTomador()
                {
                    CpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj()
                    {
                        ItemElementName = (nfse.Cli_CPF_CNPJ.Count() > 11) ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    },
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            Serializacao.servico_nfse.tcEndereco endereco = tomador.Endereco = new Serializacao.servico_nfse.tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;

            //Código do IBGE
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // Always flagged, so CodigoMunicipio is emitted even when its value is the default.
            endereco.CodigoMunicipioSpecified = true;           
            endereco.Uf = nfse.Cli_Estado;
            endereco.Cep = nfse.Cli_CEP;

            Serializacao.servico_nfse.tcContato Contato = new Serializacao.servico_nfse.tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                Contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty).Replace(" ", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address of a semicolon-separated list is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] strEmail = nfse.Cli_email.Split(';');
                    Contato.Email = strEmail[0];
                }
                else
                {
                    Contato.Email = nfse.Cli_email;
                }
            }

            // The contact is attached even when both phone and e-mail are empty.
            tomador.Contato = Contato;

            return tomador;
        }      
   
        #endregion
    }
}
