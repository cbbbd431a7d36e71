/*
 * Builds a one-RPS batch from a CAD_NFSe record, writes it as an XML file, signs it, sends it and
 * records the reply on the same record. Transmitir_NFSe drives the flow: GeraLote creates the
 * envelope and RPS, then hangs the service, provider and customer sections onto that RPS. The nfse
 * object is shared state throughout: it is read for input, and NumeroLote, NumeroRPS, protocol,
 * dates and situation fields are written back. ProcessaRetorno may trigger a note query, and
 * Transmitir_NFSe may follow with a batch status query.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Linq;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.Entidade;
using System.Xml.Serialization;
using System.Collections.Generic;
using Evvavex.Util;
using Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.NotaCarioca_1_0
{

    /// <summary>
    /// Gets the service configuration through the base constructor and passes the inherited
    /// _servicoNfse to Transmissao when sending.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) :base(servicoNfse)
        {
        }

        /// <summary>
        /// The batch file is named after the note number and company code, and FileMode.Create
        /// overwrites any earlier file of the same name. If the file is not found after writing,
        /// nothing is sent and the record's situation is left untouched.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            EnviarLoteRpsEnvio loteRps = GeraLote(nfse);

            // Example: NumeroNota 15 and CodEmpresas 3 give "nfse_lote_15_3.xml".
            var nomeArquivoLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var arquivoLote = path_Arquivos.NFSe_Lote + "\\" + nomeArquivoLote;

            var serializadorLoteRps = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            var streamLoteRps = new FileStream(arquivoLote, FileMode.Create);
            var writerLoteRps = new StreamWriter(streamLoteRps, Encoding.UTF8);
            // Serializes straight onto the FileStream and closes it before reloading, so
            // XmlDocument.Load can read the finished file.
            serializadorLoteRps.Serialize(streamLoteRps, loteRps);
            streamLoteRps.Close();

            if (File.Exists(arquivoLote))
            {
                var documentLote = new XmlDocument();
                documentLote.PreserveWhitespace = false;
                documentLote.Load(arquivoLote);

                // Uses ChildNodes[1], which expects the declaration at index 0 and the root at
                // index 1. Character replacement runs before signing, so the signature covers the
                // replaced text.
                TextoHelper.SubstituiCaracteresHTML(documentLote.ChildNodes[1].ChildNodes);

                // Signs both elements through their Id attributes, the "R..." and "L..." values
                // set by the generators below.
                var nodes = new List<string>() { "InfRps", "LoteRps" };

                var assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps);

                documentLote = assinar.Assinar(documentLote, nodes, "Id");

                // The signed document overwrites the unsigned file on disk.
                documentLote.Save(arquivoLote);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = transmissao.EnviarLoteRpsEnvio(documentLote);

                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // The batch status is queried only when the reply had no error codes and no
                // verification code has been filled in yet.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    var consultaNfse = new ConsultaNFSe();
                    consultaNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Strips special characters, then reads Protocolo and DataRecebimento when present.
        /// Convert.ToDateTime parses the date using the current culture.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var documento = new XmlDocument();
            documento.LoadXml(xmlRetorno);

            if (documento.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = documento.GetElementsByTagName("Protocolo")[0].InnerText;

            if (documento.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(documento.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // The record starts as successful and becomes Inconformidade as soon as any Codigo
            // element appears.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            if (documento.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string stsCodigo = string.Empty;
                string stsMensagem = string.Empty;
                string stsCorrecao = string.Empty;

                // Pairs the i-th Codigo with the i-th Mensagem. Correcao may be missing for an
                // index and then stays empty. Each line is appended to SituacaoInfo, with a
                // newline between them; two codes give two lines of the form "Erro:X | Mensagem:Y
                // | Correção:Z".
                for (int i = 0, c = documento.GetElementsByTagName("Codigo").Count; i < c; i++)
                {
                    stsCodigo = documento.GetElementsByTagName("Codigo")[i].InnerText;
                    stsMensagem = documento.GetElementsByTagName("Mensagem")[i].InnerText;

                    stsCorrecao = string.Empty;
                    if (documento.GetElementsByTagName("Correcao").Count > i)
                        stsCorrecao = documento.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", stsCodigo, stsMensagem, stsCorrecao);
                }

                // Only the last code read by the loop decides these overrides, and each one
                // replaces the accumulated error text.
                if (stsCodigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Besides switching to success, this branch queries the note by RPS, which runs
                // before Transmitir_NFSe checks Codigo_Verificacao.
                if (stsCodigo.Equals("E10") || stsCodigo.Equals("E010"))//Processado com sucesso.
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Consulta a Nota
                    var consultaNfse = new ConsultaNFSe();
                    consultaNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                }
            }
        }



        /// <summary>
        /// Gerar_Lista_tcRps must run before the three section builders, because they attach to the
        /// InfRps it returns.
        /// </summary>
        EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            var enviarLoteRps = new EnviarLoteRpsEnvio();

            var loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);

            var infRps = Gerar_Lista_tcRps(loteRps, nfse);

            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return enviarLoteRps;
        }



        /// <summary>
        /// The batch Id is "L" plus the batch number, so NumeroLote "57" gives Id "L57".
        /// QuantidadeRps is fixed at 1, matching the single RPS built next.
        /// </summary>
        tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();
            var numeroLote = nfse.NumeroLote;
            nfse.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            enviarLoteRps.LoteRps.QuantidadeRps = 1;
            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// The RPS number is converted with ConversorHelper.Int, used in Id "R" plus number, and
        /// written back to nfse.NumeroRPS in that form.
        /// </summary>
        tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            var numeroRPS = ConversorHelper.Int(nfse.NumeroRPS);
            var listaRps = loteRps.ListaRps = new tcRps[1];

            var rps = new tcRps();
            listaRps[0] = rps;
            var infRps = rps.InfRps = new tcInfRps();

            infRps.Id = string.Format("R{0}", numeroRPS.ToString());
            var serieRPS = nfse.SerieRPS;
            int tipoRPS = 1;

                // A TipoRPS that does not parse as an int falls back to 1.
                tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ? tipoRPS : 1;


            infRps.IdentificacaoRps = new tcIdentificacaoRps() { Numero = numeroRPS.ToString(), Serie = serieRPS, Tipo = Convert.ToSByte(tipoRPS) };
            nfse.NumeroRPS = numeroRPS.ToString();
            // The emission date is the local clock at build time, not a date stored on the record.
            infRps.DataEmissao = DateTime.Now;

            // Throwing here stops the whole send, because GeraLote runs before any file is
            // written.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");
                
            var natureza = 1;

            // A non-numeric nature code falls back to 1.
            natureza = int.TryParse(nfse.Emi_NaturezaOperacao, out natureza) ? natureza : 1; 
            infRps.NaturezaOperacao = Convert.ToSByte(natureza);
            infRps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));

            // The regime value is always set, but XmlSerializer writes it only when the Specified
            // flag is true, so only values above 0 are sent.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps.RegimeEspecialTributacaoSpecified = true;

            var optsn = 2;

            // An unparseable Simples Nacional flag defaults to 2.
            optsn = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optsn) ? optsn : 2;

            infRps.OptanteSimplesNacional = Convert.ToSByte(optsn);
            // The cultural incentive flag is fixed at 2 and the RPS status at 1.
            infRps.IncentivadorCultural = 2;
            infRps.Status = 1;

            return infRps;
        }


        /// <summary>
        /// Each *Specified flag tells XmlSerializer whether to write the optional element. Most
        /// taxes are sent only when positive, while ValorIss, BaseCalculo, Aliquota and
        /// ValorLiquidoNfse are always sent.
        /// </summary>
        tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            var servico = infRps.Servico = new tcDadosServico();

            var valores = servico.Valores = new tcValores();

            valores.ValorServicos = nfse.Valor_Total_Servicos; // Preço unitário * quantidade - Desconto - outras deduções
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > decimal.Zero;
            valores.ValorPis = nfse.PIS;
            valores.ValorPisSpecified = nfse.PIS > decimal.Zero;
            valores.ValorCofins = nfse.Cofins;
            valores.ValorCofinsSpecified = nfse.Cofins > decimal.Zero;
            valores.ValorInss = nfse.INSS;
            valores.ValorInssSpecified = nfse.INSS > decimal.Zero;
            valores.ValorIr = nfse.IRRF;
            valores.ValorIrSpecified = nfse.IRRF > decimal.Zero;
            valores.ValorCsll = nfse.CSLL;
            valores.ValorCsllSpecified = nfse.CSLL > decimal.Zero;
            // Set to 1 when any ISS amount is retained, otherwise 2.
            valores.IssRetido = nfse.ISSQN_Retido > decimal.Zero ? Convert.ToSByte(1) : Convert.ToSByte(2);

            valores.ValorIss = nfse.ISSQN;

            valores.ValorIssSpecified = true;
            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > decimal.Zero;
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > decimal.Zero;
            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;

            // A zero or negative rate is sent as zero.
            if (nfse.AliquotaISS > decimal.Zero)
                valores.Aliquota = nfse.AliquotaISS;
            else
                valores.Aliquota = decimal.Zero;
            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > decimal.Zero;
            // The conditional discount is always zero, so its element is never written.
            valores.DescontoCondicionado = decimal.Zero;
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > decimal.Zero;

            servico.ItemListaServico = nfse.Cod_Servico; //Codigo do Serviço.
            int vAtividade = 0;
            #region ok
            // The CNAE code is sent only when it parses to a positive integer.
            if (int.TryParse(nfse.Emi_CNAE, out vAtividade))
                if (vAtividade > 0)
                {
                    servico.CodigoCnae = vAtividade;
                    servico.CodigoCnaeSpecified = true;
                }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }
            #endregion

            // When the incidence flag is "D" in any case, the issuer's municipality code is used;
            // any other value uses the incidence city code.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false); //Descrição da Nota Fiscal.

            return servico;
        }

        /// <summary>
        /// Parses the municipal registration as a long and sends that number as text, so "00123"
        /// becomes "123" and a non-numeric value becomes "0".
        /// </summary>
        tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            var prestador = infRps.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long iResult = 0;

            iResult = long.TryParse(nfse.Emi_Inscricao_Municipal, out iResult) ? iResult : 0;

            prestador.InscricaoMunicipal = iResult.ToString();
            return prestador;
        }

        tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            var tomador = infRps.Tomador = new tcDadosTomador();
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                // The customer is identified only when a document number exists. A value longer
                // than 11 characters is tagged as CNPJ, and 11 or fewer as CPF.
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            };
            
                         
            tomador.RazaoSocial = nfse.Cli_RazaoSocial;


            var endereco = tomador.Endereco = new tcEndereco();

            endereco.Endereco = nfse.Cli_Logradouro;

            // A missing street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero; //Número da Rua do Fornecedor onde o serviço foi prestado
            else 
                endereco.Numero = "1"; //Número da Rua do Fornecedor onde o serviço foi prestado

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;

            var cep = nfse.Cli_CEP;
            var iCep = 0;

            // The postal code is sent only when the whole string parses as an int, so a value
            // containing a hyphen is left out.
            if (int.TryParse(cep, out iCep))
            {
                endereco.Cep = iCep;
                endereco.CepSpecified = true;
            }

            var contato = new tcContato();

            // Removes parentheses and hyphens but keeps spaces, so "(21) 5555-0000" becomes "21
            // 55550000".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "");

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // From a semicolon-separated list, only the first address is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    var vemails = nfse.Cli_email.Split(';');
                    contato.Email = vemails[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            tomador.Contato = contato;

            return tomador;
        }

    }
}
