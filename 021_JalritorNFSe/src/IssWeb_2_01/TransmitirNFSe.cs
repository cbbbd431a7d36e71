/*
 * Builds a one-RPS lot for the synchronous lot submission of the 2.01 service, writes it to disk,
 * signs it, checks it against the schema, sends it and records the reply on the invoice record.
 * Transmitir_NFSe drives the flow. GeraLote fills the serialisable request through four builders
 * that share the CAD_NFSe and the declaration object. The saved file is then reloaded, cleaned,
 * signed over the declaration and lot Id attributes, saved again and validated. ProcessaRetorno
 * writes the protocol, date, status and error text back onto nfse, and runs follow-up queries
 * depending on what the reply holds. Building the lot changes the record: NumeroLote and NumeroRPS
 * are rewritten before anything is sent.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Cryptography;
using Evvavex.Util;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.NFSe_Services_IssWeb_2_01;

namespace Jalritor.NFS_e.IssWeb_2_01
{
    /// <summary>
    /// Transmitter for this service version; it reads _servicoNfse, which the Transmitir base class
    /// holds, when it opens the transport.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        #region [ Construtor ]
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {
        }
        #endregion [ Construtor ]

        #region [ Transmitir_NFSe ]
        /// <summary>
        /// Returns nothing: every outcome is written onto nfse. If the serialised file is not found
        /// after writing, nothing is signed or sent. GeraLote runs first, so a missing natureza de
        /// operação throws before any file is created.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            EnviarLoteRpsSincronoEnvio loteRPS = GeraLote(nfse);
            //Salva arquivo físico XML de Envio
            string arquivoEnvio = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota.ToString(), nfse.CodEmpresas.ToString());
            // Example: note 123 of company 5 gives "nfse_lote_123_5.xml" in the NFSe_Lote folder.
            // Resending the same note reuses that name.
            string arquivoXMLEnvio = path_Arquivos.NFSe_Lote + "\\" + arquivoEnvio;

            XmlSerializer ser = new XmlSerializer(typeof(EnviarLoteRpsSincronoEnvio));
            // FileMode.Create truncates an existing file, so a resend overwrites the earlier lot
            // file.
            Stream s = new FileStream(arquivoXMLEnvio, FileMode.Create);
            StreamWriter w = new StreamWriter(s, Encoding.UTF8);
            ser.Serialize(s, loteRPS);

            // Closing flushes the serialised bytes, so the Load below reads the complete document
            // from disk.
            s.Close();
            if (File.Exists(arquivoXMLEnvio))
            {
                XmlDocument docXMLLote = new XmlDocument();
                // Whitespace is kept so the text that gets signed is the same text that is saved
                // and sent.
                docXMLLote.PreserveWhitespace = true;
                docXMLLote.Load(arquivoXMLEnvio);
                // Remove o "<?xml version="1.0"?>" e o xmlns:xsd="http://www.w3.org/2001/XMLSchema" 
                // que é inserida pelo XmlSerializer na  raiz do elemento "<EnviarLoteRpsEnvio>"
                // conforme recomendação do ITI
                docXMLLote.InnerXml= docXMLLote.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                // String replacement only matches these two namespace declarations in exactly this
                // order and spacing; setting InnerXml reparses the result.
                docXMLLote.InnerXml= docXMLLote.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

                //Trocar caracter especial por HTML
                TextoHelper.SubstituiCaracteresHTML(docXMLLote.ChildNodes[1].ChildNodes);

                // Element names passed to the signer with the attribute name "Id". Their values
                // are "R" plus the RPS number from Gerar_Lista_tcRps and "L" plus the lot number
                // from Gerar_tcLoteRps.
                List<string> ids = new List<string>();
                ids.Add("InfDeclaracaoPrestacaoServico");
                ids.Add("LoteRps");

                //Aqui é feita a assinatura do arquivo
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // The signer returns the document that replaces docXMLLote. The save below
                // therefore leaves the signed version on disk, even if validation then fails.
                docXMLLote = assinar.Assinar( docXMLLote, ids, "Id");

                //Salva o arquivo assinado
                docXMLLote.Save(arquivoXMLEnvio);

                //Validar o XML contra a XSD
                ValidarXML(docXMLLote);
                              
                //Envia o Lote de RPS para o servidor
                Transmissao transmissor = new Transmissao(_servicoNfse, certificado);
                // The raw reply string is handed unparsed to ProcessaRetorno.
                string xmlRetorno = transmissor.EnviarLoteRpsEnvio(docXMLLote);

                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // A lot query follows only when the reply left no error status and no verification
                // code is filled yet. Example: a reply with only Protocolo, or an E92 reply marked
                // Aguardando, triggers it. If the E10 path already filled Codigo_Verificacao
                // through an RPS query, this query is skipped.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {     
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }
        #endregion [ Transmitir_NFSe ]

        #region [ ProcessaRetorno ]
        /// <summary>
        /// Sets NumeroProtocolo, DataRecebimento, Situacao and SituacaoInfo on nfse from the reply.
        /// It may also call ConsultaNFSe, which can change nfse further.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse,X509Certificate2 certificado)
        {
            // Carrega o Retorno em um objeto XMLDocument para verificar se o Retorno 
            // contém o protocolo ou a mensagem de erros
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(xmlRetorno);

            // verifica se existe tag Protocolo no retorno
            // se existir é porque o lote foi enviado com sucesso e existe a chance de vir as notas ja autenticadas
            if (docXML.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = docXML.GetElementsByTagName("Protocolo")[0].InnerText;

            // Convert.ToDateTime parses with the current culture and throws FormatException on
            // unreadable text.
            if (docXML.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(docXML.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default; the presence of any Codigo element overrides it below.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            // verifica se existe tag Codigo no retorno
            // se existir é porque houve erro e precisamos retornar
            if (docXML.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string erroCodigo = string.Empty;
                string erroMensagem = string.Empty;
                string erroCorrecao = string.Empty;

                // Each Codigo element counts as one error entry.
                int liErros = docXML.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < liErros; i++) 
                {
                    erroCodigo = docXML.GetElementsByTagName("Codigo")[i].InnerText;
                    // Pairs the i-th Mensagem with the i-th Codigo by index, so the reply must
                    // list them in step.
                    erroMensagem = docXML.GetElementsByTagName("Mensagem")[i].InnerText;
                    erroCorrecao = string.Empty;
                    // The correction is read from the same error entry as the code, when present.
                    XmlNode noCorrecao = docXML.GetElementsByTagName("Codigo")[i].ParentNode.SelectSingleNode("*[local-name()='Correcao']");
                    if (noCorrecao != null)
                        erroCorrecao = noCorrecao.InnerText;

                    // Errors are appended to whatever SituacaoInfo already held, separated by line
                    // breaks. Example: two errors give "Erro:A | Mensagem:… | Correção:…" and then
                    // "Erro:B | …" on the next line.
                    if (i > 0)                
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erroCodigo, erroMensagem, erroCorrecao);              
                }

                // Quando a LOTE RPS fica aguardando
                if (erroCodigo.Equals("E92"))
                {
                    // Replaces the accumulated error text with a single waiting message.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";                
                }

                // Quando o Lote erro, mas o RPS foi consultada e encontrada NFSe correspondente.
                if (erroCodigo.Equals("E10") || erroCodigo.Equals("E010") )
                {
                    // The error status set above is reset to success, and the invoice is then
                    // looked up by RPS.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;                    

                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
                        
            // A reply carrying InfNfse also triggers the RPS query. With E10 as well, that query
            // runs twice.
            if (docXML.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }

        }
        #endregion [ ProcessaRetorno ]

        #region [ Gerar Objeto do Lote enviar ]
        /// <summary>
        /// The builders fill the request object graph in place, so their return values are not
        /// needed here. The lot goes first because the declaration is hung on its ListaRps.
        /// </summary>
        private EnviarLoteRpsSincronoEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsSincronoEnvio enviarLoteRps = new EnviarLoteRpsSincronoEnvio();
            
            // ajusta o código do lote para removar o 35 na frente                  
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);

            tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(loteRps, nfse);

            Gerar_Servico(infDps, nfse);

            Gerar_Prestador(infDps, nfse);

            Gerar_Tomador(infDps, nfse);

            return enviarLoteRps;            
        }
        
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsSincronoEnvio enviarLoteRps, CAD_NFSe nfse)
        {                        
            enviarLoteRps.LoteRps = new tcLoteRps();            

            // Keeps the first two characters as converted by ConversorHelper.Int, followed by
            // everything from index 8 on. Example: "2400000012345" gives "2412345" if "24"
            // converts to 24. Substring throws ArgumentOutOfRangeException when NumeroLote has
            // fewer than 8 characters.
            string id = (ConversorHelper.Int(nfse.NumeroLote.Substring(0, 2)) + "" + nfse.NumeroLote.Substring(8));
            nfse.NumeroLote = id.ToString();

            // The "L" prefix forms the lot Id that the signer references through the "LoteRps"
            // entry.
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", id.ToString());

            enviarLoteRps.LoteRps.NumeroLote = id.ToString();

            enviarLoteRps.LoteRps.versao = "2.01";

            tcCpfCnpj cpfCnpj = new tcCpfCnpj();
            // More than 11 characters is taken as a CNPJ, otherwise a CPF. Punctuation in the
            // stored value counts toward the length.
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                cpfCnpj.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                cpfCnpj.Cpf = nfse.Emi_CPF_CNPJ;

            enviarLoteRps.LoteRps.CpfCnpj = cpfCnpj;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            // como estamos enviando apenas 1 RPS então a quantidade é 1
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }
        
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The same integer is used for the signing Id, the RPS number and the rewritten
            // NumeroRPS on the record.
            int idRps = ConversorHelper.Int(nfse.NumeroRPS);

            tcDeclaracaoPrestacaoServico[] tcDPS;
            // A one-element list, matching QuantidadeRps = 1 in the lot header.
            tcDPS = loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];

            tcDeclaracaoPrestacaoServico dps = new tcDeclaracaoPrestacaoServico();
            tcDPS[0] = dps;

            tcInfDeclaracaoPrestacaoServico infDps = dps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

            // Example: RPS 57 gives Id "R57", which the signer finds through the
            // "InfDeclaracaoPrestacaoServico" entry.
            infDps.Id = string.Format("R{0}", idRps.ToString());

            tcInfRps infRps;
            infRps = infDps.Rps = new tcInfRps();

            string serie = nfse.SerieRPS;
            int tipoRPS = 1;
            // Non-numeric TipoRPS falls back to 1. Convert.ToSByte throws OverflowException
            // outside -128..127.
            tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ? tipoRPS : 1;
            infRps.IdentificacaoRps = new tcIdentificacaoRps() { Numero = idRps.ToString(), Serie = serie, Tipo = Convert.ToSByte(tipoRPS) };

            // Stores the normalised number, so a value like "00057" becomes "57" if
            // ConversorHelper.Int yields 57.
            nfse.NumeroRPS = idRps.ToString();

            // The local current time is used; Competencia reuses this same value below.
            infRps.DataEmissao = DateTime.Now;
            
            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));

            // The element is emitted only for a positive regime code; zero leaves it out.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)            
                infDps.RegimeEspecialTributacaoSpecified = true;

            int optanteSimples = 2;
            // Non-numeric text falls back to 2.
            optanteSimples = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimples) ? optanteSimples : 2;
            
            infDps.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);

            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
                        
            infDps.Competencia = infRps.DataEmissao;

            infRps.Status = 1;

            return infDps;
        }

        /// <summary>
        /// Each amount is formatted to two decimals with the current culture and parsed back with
        /// the same culture. For example, 10.456 becomes 10.46. Each *Specified flag controls
        /// whether the optional element is serialised.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {            
            tcDadosServico servico = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico valores = servico.Valores = new tcValoresDeclaracaoServico();

            valores.ValorServicos = Decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));

            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // These flags test the unrounded amount. OutrasRetencoes below tests the rounded one,
            // so an amount under 0.005 is emitted as 0.00 here but omitted there.
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;

            valores.ValorPis = Decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = nfse.PIS > 0;

            valores.ValorCofins = Decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = nfse.Cofins > 0;

            valores.ValorInss = Decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = nfse.INSS > 0;

            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = nfse.IRRF > 0;

            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = nfse.CSLL > 0;

            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;

            // Example: "T" or "t" gives 1, anything else gives 2. The element is serialised only
            // when ISSQN_Retido is positive.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                // Retido Tomador
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                // Não Retido
                servico.ResponsavelRetencao = 2;
            }
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            servico.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // Incidence "D" takes the issuer's IBGE city code, otherwise the separate incidence
            // city code. The element is always emitted.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;

            // Example: a retained ISS of 5.00 gives 1, while zero gives 2; the Simples check below
            // compares against this same 1.
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
          
            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            
            // "0.00##" keeps two to four decimals. Example: 5 gives 5.00 and 2.1234 stays 2.1234,
            // while longer fractions are rounded to four places.
            valores.Aliquota = decimal.Parse(string.Format("{0:0.00##}", nfse.AliquotaISS));

            // ISS Municipal do Prestador de Foram, não enviar
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                valores.ValorIssSpecified = false;
                valores.AliquotaSpecified = false;

                if (infDps.OptanteSimplesNacional == 1 && servico.IssRetido == 1)
                {
                    valores.ValorIssSpecified = true;
                    valores.AliquotaSpecified = true;
                }
                else if (infDps.OptanteSimplesNacional == 1)
                {
                    valores.AliquotaSpecified = true;
                }                
            }
            else 
            {
                valores.ValorIssSpecified = true;
                valores.AliquotaSpecified = true;
            }

            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;

            // Always zero, so the conditioned discount is never serialised.
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0;

            servico.ItemListaServico = nfse.Cod_Servico;

            int cnae = 0;
            // CNAE is emitted only when it parses as an integer greater than zero.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = cnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // Thrown while the lot is being built, before any file is written or anything is sent.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int exigibilidadeISS = 1;
            // Non-numeric text falls back to 1.
            exigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out exigibilidadeISS) ? exigibilidadeISS : 1;

            servico.ExigibilidadeISS = Convert.ToSByte(exigibilidadeISS);

            return servico;
        }
       
        /// <summary>
        /// Uses the same CPF/CNPJ length rule as the lot header, so both carry the same issuer
        /// document.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infDps.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj cpfCnpj = new tcCpfCnpj();
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                cpfCnpj.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                cpfCnpj.Cpf = nfse.Emi_CPF_CNPJ;

            prestador.CpfCnpj = cpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        /// <summary>
        /// IdentificacaoTomador is always attached, and it stays empty when the customer has no
        /// CPF/CNPJ.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.Tomador = new tcDadosTomador();

            tcIdentificacaoTomador valorTomador = new tcIdentificacaoTomador();

            //# Caso não tenha o cpf, não vai na tag Tomador/IdentificacaoTomador/CpfCnpj
            //  o CPF, CNPJ, ou o Documento no Exterior deve ser informado.

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tcCpfCnpj cpfCnpj = new tcCpfCnpj();

                if (nfse.Cli_CPF_CNPJ.Length > 11)
                    cpfCnpj.Cnpj = nfse.Cli_CPF_CNPJ;
                else
                    cpfCnpj.Cpf = nfse.Cli_CPF_CNPJ;

                valorTomador.CpfCnpj = cpfCnpj;

                // A municipal registration is included only together with a document.
                if (!string.IsNullOrEmpty(nfse.Cli_Inscricao_Municipal))
                {
                    valorTomador.InscricaoMunicipal = nfse.Cli_Inscricao_Municipal;
                }
            }

            tomador.IdentificacaoTomador = valorTomador;

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco;
            endereco = tomador.Endereco = new tcEndereco();

            endereco.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero; 
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;

            // The same customer city code is also placed in Servico.CodigoMunicipio.
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;

            endereco.Uf = nfse.Cli_Estado;
            endereco.Cep = nfse.Cli_CEP;

            tcContato contato = new tcContato();

            // Only parentheses, hyphens and underscores are removed. Example: "(11) 1234-5678"
            // becomes "11 12345678", keeping the space.
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "").Replace("_", "");

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first of several semicolon-separated addresses is sent; "first;second"
                // gives "first".
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] Email = nfse.Cli_email.Split(';');
                    contato.Email = Email[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            tomador.Contato = contato;
            
            return tomador;
        }
        #endregion [ Gerar Objeto do Lote enviar ]

        #region [ ValidarXML ]
        /// <summary>
        /// Validates the signed document against two embedded schemas: the NFS-e schema under its
        /// namespace and the XML signature schema under an empty entry. It runs after the signed
        /// file is saved and before transmission.
        /// </summary>
        private void ValidarXML(System.Xml.XmlDocument docXML)
        {
            // carrega na lista de xsd o arquivo xsd do nfse
            // e o arquivo de assinatura, caso exista
            var schemaList = new List<XMLHelper.SchemaXSD>();
            schemaList.Add(new XMLHelper.SchemaXSD { NameSpace = "http://www.abrasf.org.br/nfse.xsd", Xsd = Schemas.Rec_XSD.nfse_v2_01 });
            schemaList.Add(new XMLHelper.SchemaXSD { NameSpace = "", Xsd = Schemas.Rec_XSD.xmldsig_core_schema20020212 });

            // valida o xml contra xsd
            XMLHelper.ValidarXML(docXML, schemaList);
        }
        #endregion [ ValidarXML ]
    }
}
