/*
 * Turns one CAD_NFSe into a synchronous lot holding a single RPS, writes it to an XML file, signs
 * it with the given certificate, sends it, and writes the reply back onto the same nfse object.
 * Transmitir_NFSe drives the flow: GeraLote builds the object tree, XmlSerializer writes it to
 * disk, and the file is reloaded, cleaned, signed and saved again before Transmissao sends it.
 * ProcessaRetorno then fills the protocol, status and messages and may call ConsultaNFSe to fetch
 * the note. The nfse instance is shared state: the builders rewrite NumeroLote and NumeroRPS, and
 * the reply overwrites Situacao and SituacaoInfo.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Xsl;
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IssWeb_2_02;
using Jalritor.Util;

namespace Jalritor.NFS_e.IssWeb_2_02
{
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// The service settings go to the base class; the _servicoNfse used when sending is
        /// inherited, since this class declares no such field.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }

        /// <summary>
        /// Realiza toda a tratativa para a transmissão do lote, 
        /// desde a assinatura digital até o retorno do status do lote, 
        /// atualizando a NFSe passada com os dados de retorno
        /// </summary>
        /// <param name="nfse">NFSe que será criada</param>
        /// <param name="certificado">Certificado digital para assinatura e comunicação com a operadora</param>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Built before any file is created, so a missing natureza de operação exception from
            // Gerar_Servico leaves nothing on disk.
            var loteNFSe = GeraLote(nfse);

            //Monta o nome do arquivo e caminho para salvar o arquivo 
            var n_Arquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var arquivoGerado = path_Arquivos.NFSe_Lote + "\\" + n_Arquivo;

            #region Serialização

            var serializer = new XmlSerializer(typeof(EnviarLoteRpsSincronoEnvio));

            System.IO.Stream objStream = new FileStream(arquivoGerado, FileMode.Create);
            System.IO.StreamWriter objStreamWriter = new StreamWriter(objStream, System.Text.Encoding.UTF8);
            // Serialization writes straight to the FileStream, so the output carries the XML
            // declaration and the xsd/xsi namespace declarations that XmlSerializer adds by
            // default.
            serializer.Serialize(objStream, loteNFSe);

            objStream.Close();

            #endregion

            if (File.Exists(arquivoGerado))
            {
                var xmlAssinado = new XmlDocument();
                xmlAssinado.PreserveWhitespace = false;
                xmlAssinado.Load(arquivoGerado);
                // Removes the default xsd/xsi declarations as one literal string, so the signed
                // XML matches what is sent; if the serializer writes them in another order or
                // spacing, nothing is removed.
                xmlAssinado.InnerXml = xmlAssinado.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");

                // ChildNodes[0] is the XML declaration kept by Load, so index 1 is the root
                // element whose children get their characters replaced.
                TextoHelper.SubstituiCaracteresHTML(xmlAssinado.ChildNodes[1].ChildNodes);

                List<string> tags = new List<string>() { "InfDeclaracaoPrestacaoServico", "LoteRps" };

                var assinarNFSe = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Each element named in tags is signed by the value of its Id attribute, which
                // Gerar_tcLoteRps sets to "L"+lot number and Gerar_Lista_tcRps sets to "R"+RPS
                // number.
                xmlAssinado = assinarNFSe.Assinar(xmlAssinado, tags, "Id");

                // Overwrites the unsigned file, so the copy left on disk is the signed one that
                // was sent.
                xmlAssinado.Save(arquivoGerado);

                //Realiza a chamada web service por meio de classes dinâmica, a partir do XSD.
                var Transmissao = new Transmissao(_servicoNfse, certificado);
                var enviarLote = Transmissao.EnviarLoteRpsEnvio(xmlAssinado);

                ProcessaRetorno(enviarLote, nfse, certificado); //Processa o retorno da prefeitura

                // A lot query runs only if the reply had no error codes and no earlier query
                // inside ProcessaRetorno has already filled Codigo_Verificacao.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Realiza o processamento da String de retorno da Operadora
        /// </summary>
        /// <param name="xmlRetorno">XML de Retorno</param>
        /// <param name="nfse">NFSe para atualizar os dados</param>
        /// <param name="certificado">Certificado digital</param>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument retorno = new XmlDocument();
            retorno.LoadXml(xmlRetorno);

            if (retorno.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = retorno.GetElementsByTagName("Protocolo")[0].InnerText;

            if (retorno.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(retorno.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the starting state, and an error code found below overrides it; a reply
            // with only a protocol therefore counts as success.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso; // Colocado aqui, pois quando enviado 2 lotes antes de consultar o retorno será processado_com_sucesso

            if (retorno.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                var codErro = string.Empty;
                var mensagem = string.Empty;
                var correcao = string.Empty;

                // Codigo, Mensagem and Correcao are paired by position in document order, so the
                // i-th message belongs to the i-th code; Correcao is optional and its count is
                // checked before reading it.
                for (int i = 0, j = retorno.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    codErro = retorno.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = retorno.GetElementsByTagName("Mensagem")[i].InnerText;

                    correcao = string.Empty;
                    if (retorno.GetElementsByTagName("Correcao").Count > i)
                        correcao = retorno.GetElementsByTagName("Correcao")[i].InnerText;

                    // Each error after the first goes on a new line of SituacaoInfo, which is
                    // appended to, not reset.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codErro, mensagem, correcao);
                }

                // codErro holds only the last code in the list, so this check and the next look at
                // the last error alone; E92 replaces the whole error text with a waiting message.
                if (codErro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Either spelling of this code turns the result back into success and queries the
                // note by its RPS.
                if (codErro.Equals("E10") || codErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            // A reply that already holds an InfNfse also triggers the RPS query, so with code E10
            // and an InfNfse present the query runs twice.
            if (retorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        #region Gera Objeto EnviarLoteRpsEnvio

        private EnviarLoteRpsSincronoEnvio GeraLote(CAD_NFSe nfse)
        {
            var lote = new EnviarLoteRpsSincronoEnvio();

            // Order matters: the lot must exist before the RPS list is attached to it, and the
            // service, provider and recipient builders all fill the declaration that
            // Gerar_Lista_tcRps returns.
            var inficLote = Gerar_tcLoteRps(lote, nfse);
            var infDps = Gerar_Lista_tcRps(inficLote, nfse);

            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);


            return lote;
        }

        #region RPS

        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsSincronoEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            // NumeroLote must have at least 8 characters. Its first two characters go through
            // ConversorHelper.Int and back to text, then characters 8 onward are appended; if the
            // helper reads "05" as 5, "0500000012" becomes "512".
            var numLote = ConversorHelper.Int(nfse.NumeroLote.Substring(0,2)).ToString() + nfse.NumeroLote.Substring(8);
            // Writes the shortened number back, so the nfse carries the same lot number that is
            // sent.
            nfse.NumeroLote = numLote.ToString();

            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numLote.ToString();
            enviarLoteRps.LoteRps.versao = "2.02";

            var tcCpfCnpjLote = new tcCpfCnpj();
            // A document with more than 11 characters goes out as CNPJ, otherwise as CPF;
            // formatted text with dots or dashes would change which branch is taken.
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                tcCpfCnpjLote.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                tcCpfCnpjLote.Cpf = nfse.Emi_CPF_CNPJ;

            enviarLoteRps.LoteRps.CpfCnpj = tcCpfCnpjLote;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Matches the one-element ListaRps built in Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1; // Sempre envia 1 por lote.

            return enviarLoteRps.LoteRps;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            var numRPS = ConversorHelper.Int(nfse.NumeroRPS);

            //Instancia o RPS
            loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];
            var Rps = new tcDeclaracaoPrestacaoServico();
            loteRps.ListaRps[0] = Rps;

            //Instancia o INFRPS
            var infDps = Rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

            // This Id is the reference used when the declaration element is signed.
            infDps.Id = string.Format("R{0}", numRPS.ToString());

            //Gera o objeto de IdentificaoRPS no RPS
            var infRps = infDps.Rps = new tcInfRps();

            var serieRPS = nfse.SerieRPS;
            var tipoRPS = 1;
            // A TipoRPS that does not parse becomes 1; Convert.ToSByte below throws for values
            // above 127.
            tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ? tipoRPS : 1;

            infRps.IdentificacaoRps = new tcIdentificacaoRps() { Numero = numRPS.ToString(), Serie = serieRPS, Tipo = Convert.ToSByte(tipoRPS) };
            // The RPS number is written back in the form produced by ConversorHelper.Int, so the
            // nfse and the XML carry the same text.
            nfse.NumeroRPS = numRPS.ToString();

            infRps.DataEmissao = DateTime.Now;
            // The value is always assigned, but XmlSerializer writes it only when the Specified
            // flag is set, that is, when the regime is above zero.
            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            var OptanteSimplesNacional = 2;
            // A non-numeric or empty value becomes 2; Gerar_Servico later checks this field for 1
            // when deciding which ISS values to send.
            OptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out OptanteSimplesNacional) ? OptanteSimplesNacional : 2;

            infDps.OptanteSimplesNacional = Convert.ToSByte(OptanteSimplesNacional);
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);


            // Competência is the same instant as the emission date.
            infDps.Competencia = infRps.DataEmissao;
            infRps.Status = 1;

            return infDps;
        }

        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {

            //Cria o objeto de Serviço no RPS
            var Servico = infDps.Servico = new tcDadosServico();
            var Valores = Servico.Valores = new tcValoresDeclaracaoServico();

            // Each amount is rounded by formatting to two decimals and parsing back with the same
            // culture, e.g. 1234.567 becomes 1234.57.
            Valores.ValorServicos = Decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            Valores.ValorDeducoes = Decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // The *Specified flags make XmlSerializer omit a value that is zero or below.
            Valores.ValorDeducoesSpecified = (nfse.Outras_Deducoes > 0) ? true : false;

            Valores.ValorPis = Decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            Valores.ValorPisSpecified = (nfse.PIS > 0) ? true : false;

            Valores.ValorCofins = Decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            Valores.ValorCofinsSpecified = (nfse.Cofins > 0) ? true : false;

            Valores.ValorInss = Decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            Valores.ValorInssSpecified = (nfse.INSS > 0) ? true : false;

            Valores.ValorIr = Decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            Valores.ValorIrSpecified = (nfse.IRRF > 0) ? true : false;

            Valores.ValorCsll = Decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            Valores.ValorCsllSpecified = (nfse.CSLL > 0) ? true : false;

            Valores.OutrasRetencoes = Decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // This flag tests the rounded value, while the flags above test the raw nfse amounts.
            Valores.OutrasRetencoesSpecified = (Valores.OutrasRetencoes > 0) ? true : false;

            // "T" (any case) gives responsible party 1 and anything else 2, but the field is
            // written only when ISS is retained.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                Servico.ResponsavelRetencao = 1;
            }
            else
            {
                Servico.ResponsavelRetencao = 2;
            }

            Servico.ResponsavelRetencaoSpecified = (nfse.ISSQN_Retido > 0) ? true : false;

            #region Município

            //Código de Município do Tomador
            Servico.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // For incidence "D" the issuer's IBGE code is used; otherwise the note's own incidence
            // city code.
            Servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            Servico.MunicipioIncidenciaSpecified = true;
            Servico.IssRetido = (nfse.ISSQN_Retido > 0) ? Convert.ToSByte(1) : Convert.ToSByte(2);

            #endregion


            Valores.ValorIss = Decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            // The format keeps two to four decimals, e.g. 5 gives 5.00 and 0.0275 stays 0.0275.
            Valores.Aliquota = Decimal.Parse(string.Format("{0:0.00##}", nfse.AliquotaISS));

            // With incidence "D", ISS value and rate are omitted unless the issuer is Simples
            // Nacional (1): retained ISS then sends both, non-retained sends the rate only. Any
            // other incidence sends both.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                Valores.ValorIssSpecified = false;
                Valores.AliquotaSpecified = false;

                if (infDps.OptanteSimplesNacional == 1 && Servico.IssRetido == 1)
                {
                    Valores.ValorIssSpecified = true;
                    Valores.AliquotaSpecified = true;
                }
                else if (infDps.OptanteSimplesNacional == 1)
                {
                    Valores.AliquotaSpecified = true;
                }
            }
            else
            {
                Valores.ValorIssSpecified = true;
                Valores.AliquotaSpecified = true;
            }

            Valores.DescontoIncondicionado = Decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            Valores.DescontoIncondicionadoSpecified = (Valores.DescontoIncondicionado > 0) ? true : false;

            // Always zero, so its Specified flag is false and the element is never written.
            Valores.DescontoCondicionado = Decimal.Parse(string.Format("{0:0.00}", 0));
            Valores.DescontoCondicionadoSpecified = (Valores.DescontoCondicionado > 0) ? true : false;

            Servico.ItemListaServico = nfse.Cod_Servico;

            var cnae = 0;
            // The CNAE is sent only when it parses as an integer above zero.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    Servico.CodigoCnae = cnae;
                    Servico.CodigoCnaeSpecified = true;
                }
            }

            //Código de Tributação no Município
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                Servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            Servico.Discriminacao = UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // Thrown after the values are set, but before any file exists, because GeraLote runs
            // first in Transmitir_NFSe.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            var NaturezaOperacao = 1;
            // A non-numeric code falls back to 1, which becomes the ISS exigibility.
            NaturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out NaturezaOperacao) ? NaturezaOperacao : 1;

            Servico.ExigibilidadeISS = Convert.ToSByte(NaturezaOperacao);

            return Servico;
        }

        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var prestador = infDps.Prestador = new tcIdentificacaoPrestador();
            var cpfCnpjPrest = new tcCpfCnpj();
            // The same CPF/CNPJ length rule and issuer data as the lot header, so both identify
            // the same provider.
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                cpfCnpjPrest.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                cpfCnpjPrest.Cpf = nfse.Emi_CPF_CNPJ;
            prestador.CpfCnpj = cpfCnpjPrest;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            #region Tomador

            //Preenche os dados do Tomador

            var tomador = infDps.Tomador = new tcDadosTomador();
            var identificacaoTomador = new tcIdentificacaoTomador();

            // Without a document the recipient identification stays empty, with no CpfCnpj.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                var cpFCnpj = new tcCpfCnpj();
                if (nfse.Cli_CPF_CNPJ.Length > 11)
                    cpFCnpj.Cnpj = nfse.Cli_CPF_CNPJ;
                else
                    cpFCnpj.Cpf = nfse.Cli_CPF_CNPJ;

                identificacaoTomador.CpfCnpj = cpFCnpj;
            }

            tomador.IdentificacaoTomador = identificacaoTomador;

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            var endTomador = tomador.Endereco = new tcEndereco();

            endTomador.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) endTomador.Numero = nfse.Cli_Numero; else endTomador.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) endTomador.Complemento = nfse.Cli_Complemento;
            endTomador.Bairro = nfse.Cli_Bairro;
            endTomador.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endTomador.CodigoMunicipioSpecified = true;
            endTomador.Uf = nfse.Cli_Estado;
            endTomador.Cep = nfse.Cli_CEP;

            // Telefone e Email
            var contato = new tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Of a semicolon-separated list only the first entry is sent, e.g. "first;second"
                // gives "first".
                if (nfse.Cli_email.Contains(";"))
                {
                    var separarEmails = nfse.Cli_email.Split(';');
                    contato.Email = separarEmails[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            tomador.Contato = contato;

            return tomador;

            #endregion
        }
        #endregion

        #endregion
    }
}
