/*
 * Builds a single-RPS lot from a CAD_NFSe and sends it to the ISS Curitiba web service, then
 * copies the service's reply onto the same nfse object. GeraLote fills a
 * servico_nfse.EnviarLoteRpsEnvio tree. Transmitir_NFSe serializes that tree to a file, rewrites
 * and signs the XML, saves it again, transmits it and passes the reply to ProcessaRetorno.
 * ProcessaRetorno sets the protocol, the receipt date, the situation and the error text on nfse.
 * Depending on the reply, a ConsultaNFSe query can follow to fetch the remaining note data.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Cryptography;
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssCuritiba_1_0.Serializacao;
using servico_nfse = Jalritor.NFS_e.IssCuritiba_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IssCuritiba_1_0
{
    class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {
        }

        /// <summary>
        /// Works in a fixed order: build, serialize, reload, normalize, sign, save, send, process.
        /// Signing runs on the normalized XML, so any change to the XML after the Assinar call
        /// would not be covered by the signature.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Monta lote
            var lote = GeraLote(nfse);

            // Serializa objeto para arquivo XML
            string nomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The lot file goes in the NFSe_Lote folder and is named from the note number and
            // company code, so sending the same note again overwrites its earlier lot file.
            string caminhoLoteXml = path_Arquivos.NFSe_Lote + "\\" + nomeArquivo;
            XmlSerializer serializer = new XmlSerializer(typeof(servico_nfse.EnviarLoteRpsEnvio));
            Stream textWriter = new FileStream(caminhoLoteXml, FileMode.Create);
            StreamWriter sw = new StreamWriter(textWriter, System.Text.Encoding.UTF8);
            // The serializer writes straight to the FileStream, and Close flushes it before the
            // file is reloaded below.
            serializer.Serialize(textWriter, lote);
            textWriter.Close();

            if (File.Exists(caminhoLoteXml))
            {
                // Assina lote
                XmlDocument xmlDoc = new XmlDocument();
                // With whitespace not preserved, indentation from serialization is dropped on
                // load, so it is not part of the content that gets signed.
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminhoLoteXml);

                // Each assignment to InnerXml re-parses the whole document. These edits add a
                // UTF-8 encoding to the declaration and strip the xsd, xsi and default namespace
                // declarations, leaving the elements without a namespace before signing.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", "<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns=\"http://srv2-isscuritiba.curitiba.pr.gov.br/iss/nfse.xsd\"", "");
                // ChildNodes[1] is the root element, because ChildNodes[0] is the XML declaration;
                // only the root's children are passed to the helper.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // These are the element names whose "id" attributes are referenced by the
                // signature: the RPS data and the whole lot.
                List<string> Reference_Ids = new List<string>()
                {
                    "InfRps",
                    "LoteRps"
                };

                var assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = assinar.Assinar(xmlDoc, Reference_Ids, "id");

                xmlDoc.Save(caminhoLoteXml);

                // Transmite
                
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The signed document, not the file on disk, is what gets transmitted; the saved
                // file is a copy of what was sent.
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xmlDoc);

                // Processa Retorno
                this.ProcessaRetorno(xmlRetorno, nfse, certificado);
                // The consult runs only when no error was recorded and no verification code was
                // filled in, for example after ProcessaRetorno or its E10 query left
                // Codigo_Verificacao empty.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // Caso não tenha o número da nota, busca informações da NFSe
                    
                    var consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Reads the reply by tag name anywhere in the document, with no regard for namespace or
        /// nesting.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            var doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            // If Protocolo or DataRecebimento is missing, the nfse keeps its earlier values for
            // those fields.
            if (doc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = doc.GetElementsByTagName("Protocolo")[0].InnerText;
            if (doc.GetElementsByTagName("DataRecebimento").Count > 0 && !(string.IsNullOrEmpty(doc.GetElementsByTagName("DataRecebimento")[0].InnerText)))
                nfse.DataRecebimento = Convert.ToDateTime(doc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default; the reply can only downgrade it when at least one Codigo
            // element is present.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigo_erro = string.Empty;
                string erro_msg = string.Empty;
                string erro_correcao = string.Empty;
                // Each Codigo is paired with the Mensagem at the same index, so a Mensagem must
                // exist for every Codigo. Correcao is optional per index and left empty when
                // absent. Lines are joined with newlines and appended to whatever SituacaoInfo
                // already held.
                for (int i = 0, j = doc.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    codigo_erro = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    erro_msg = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    erro_correcao = string.Empty;

                    if (doc.GetElementsByTagName("Correcao").Count > i)
                        erro_correcao = doc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo_erro, erro_msg, erro_correcao);
                }

                // Only the last code read in the loop is tested here and below. With codes E05 and
                // E92, the situation becomes Aguardando and the accumulated error text is
                // replaced.
                if (codigo_erro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 and E010 both turn the reply back into success, and the NFSe is then queried
                // by RPS to fill in its data.
                if (codigo_erro.Equals("E10") || codigo_erro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    
                    var consultaNfse = new ConsultaNFSe();
                    consultaNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }
        }

        #region Métodos Auxiliares

        /// <summary>
        /// The lot must be created first. Gerar_tcLoteRps attaches LoteRps to the envelope, and
        /// Gerar_Lista_tcRps creates the tcInfRps that the service, provider and taker builders
        /// then fill in.
        /// </summary>
        private servico_nfse.EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            servico_nfse.EnviarLoteRpsEnvio enviarLoteRpsEnvio = new servico_nfse.EnviarLoteRpsEnvio();
            var loteRps = Gerar_tcLoteRps(enviarLoteRpsEnvio, nfse);
            var infRps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);
            return enviarLoteRpsEnvio;
        }

        /// <summary>
        /// The lot id is the lot number prefixed with "L". NumeroLote "35" gives id "L35", which is
        /// the value the signature reference for LoteRps points to.
        /// </summary>
        private servico_nfse.tcLoteRps Gerar_tcLoteRps(servico_nfse.EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new servico_nfse.tcLoteRps();
            string num_lote = nfse.NumeroLote;
            nfse.NumeroLote = num_lote.ToString();
            enviarLoteRps.LoteRps.id = string.Format("L{0}", num_lote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = num_lote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Exactly one RPS is sent per lot, matching the single-element ListaRps built next.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;
            return enviarLoteRps.LoteRps;
        }

        private servico_nfse.tcInfRps Gerar_Lista_tcRps(servico_nfse.tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The RPS number is normalized through ConversorHelper.Int and written back to
            // nfse.NumeroRPS. NumeroRPS "120" yields id "R120" and Numero "120".
            int num_rps = ConversorHelper.Int(nfse.NumeroRPS);
            loteRps.ListaRps = new servico_nfse.tcRps[1];
            servico_nfse.tcRps rps = new servico_nfse.tcRps();
            loteRps.ListaRps[0] = rps;
            servico_nfse.tcInfRps infRps = rps.InfRps = new servico_nfse.tcInfRps();
            infRps.id = string.Format("R{0}", num_rps.ToString());

            string serie_rps = nfse.SerieRPS;
            var tipoRps = 1; // normal
            // A TipoRPS that does not parse falls back to 1. Convert.ToSByte throws
            // OverflowException for values above 127; the same applies to the codes below.
            tipoRps = int.TryParse(nfse.TipoRPS.ToString(), out tipoRps) ? tipoRps : 1;
            infRps.IdentificacaoRps = new servico_nfse.tcIdentificacaoRps
            {
                Numero = num_rps.ToString(),
                Serie = serie_rps,
                Tipo = Convert.ToSByte(tipoRps)
            };

            nfse.NumeroRPS = num_rps.ToString();
            // The emission date is the local time of transmission, not a date stored on the nfse.
            infRps.DataEmissao = System.DateTime.Now;

            var naturezaOperacao = 1;
            naturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out naturezaOperacao) 
                ? naturezaOperacao : 1;
            infRps.NaturezaOperacao = Convert.ToSByte(naturezaOperacao);

            infRps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // RegimeEspecialTributacao is always assigned, but it is only flagged for output when
            // the converted value is above zero.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0) infRps.RegimeEspecialTributacaoSpecified = true;

            var optanteSimplesNacional = 2;
            // An unparsable OptanteSimplesNacional defaults to 2, while IncentivadorCultural is
            // always 2 and Status always 1.
            optanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional)
                ? optanteSimplesNacional : 2;
            infRps.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);

            infRps.IncentivadorCultural = 2;
            infRps.Status = 1;

            return infRps;
        }

        private servico_nfse.tcDadosServico Gerar_Servico(servico_nfse.tcInfRps infRps, CAD_NFSe nfse)
        {
            servico_nfse.tcDadosServico servico = infRps.Servico = new servico_nfse.tcDadosServico();
            servico_nfse.tcValores valores = servico.Valores = new servico_nfse.tcValores();

            valores.ValorServicos = nfse.Valor_Total_Servicos;
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            // Each *Specified flag decides whether the optional value is serialized; tax amounts
            // of zero are left out of the XML.
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            valores.ValorPis = nfse.PIS;
            valores.ValorPisSpecified = nfse.PIS > 0;
            valores.ValorCofins = nfse.Cofins;
            valores.ValorCofinsSpecified = nfse.Cofins > 0;
            valores.ValorInss = nfse.INSS;
            valores.ValorInssSpecified = nfse.INSS > 0;
            valores.ValorIr = nfse.IRRF;
            valores.ValorIrSpecified = nfse.IRRF > 0;
            valores.ValorCsll = nfse.CSLL;
            valores.ValorCsllSpecified = nfse.CSLL > 0;
            // IssRetido is a 1/2 code derived from the retained amount: a retained ISS of 10.00
            // gives 1, and 0 gives 2.
            valores.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.ValorIss = nfse.ISSQN;
            valores.ValorIssSpecified = true;
            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0;
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;
            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;
            // The rate is stored as a fraction: AliquotaISS 5 becomes 0.05. Zero or negative rates
            // are written as 0.
            valores.Aliquota = nfse.AliquotaISS > 0 ? (nfse.AliquotaISS / 100) : 0;
            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = (valores.DescontoIncondicionado > 0);
            valores.DescontoCondicionado = 0;
            valores.DescontoCondicionadoSpecified = (valores.DescontoCondicionado > 0);
            servico.ItemListaServico = nfse.Cod_Servico;

            var cnaeNumerico = 0;
            // The CNAE is sent only when it parses as a positive integer; otherwise it is omitted.
            if (int.TryParse(nfse.Emi_CNAE, out cnaeNumerico))
            {
                if (cnaeNumerico > 0)
                {
                    servico.CodigoCnae = cnaeNumerico;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // Incidence "D", compared case-insensitively, uses the issuer's IBGE municipality
            // code; any other value uses the incidence city code.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return servico;
        }

        private servico_nfse.tcIdentificacaoPrestador Gerar_Prestador(servico_nfse.tcInfRps infRps, CAD_NFSe nfse)
        {
            servico_nfse.tcIdentificacaoPrestador prestador = infRps.Prestador = new servico_nfse.tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            return prestador;
        }

        private servico_nfse.tcDadosTomador Gerar_Tomador(servico_nfse.tcInfRps infRps, CAD_NFSe nfse)
        {
            servico_nfse.tcDadosTomador tomador = infRps.Tomador = new servico_nfse.tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new servico_nfse.tcIdentificacaoTomador
                {
                    CpfCnpj = new servico_nfse.tcCpfCnpj
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? servico_nfse.ItemChoiceType.Cnpj : servico_nfse.ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }
            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            servico_nfse.tcEndereco endereco = tomador.Endereco = new servico_nfse.tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;
            // An empty street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) endereco.Numero = nfse.Cli_Numero; else endereco.Numero = "1";
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;
            endereco.Uf = nfse.Cli_Estado;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            // Foreign takers ("EX") leave out the municipality code.
            if (nfse.Cli_Estado == "EX") endereco.CodigoMunicipioSpecified = false;
            string cep = nfse.Cli_CEP;
            int cepNumerico = 0;

            // The CEP is sent only if the whole string parses as an int, so "80000-000" is not
            // sent while "80000000" is.
            if (int.TryParse(cep, out cepNumerico))
            {
                endereco.Cep = cepNumerico;
                endereco.CepSpecified = true;
            }

            servico_nfse.tcContato contato = new servico_nfse.tcContato();
            // Only parentheses and hyphens are removed: "(41) 3333-4444" becomes "41 33334444",
            // and the space is kept.
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone)) contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "");
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] email_address = nfse.Cli_email.Split(';');
                    contato.Email = email_address[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }
            tomador.Contato = contato;

            return tomador;
        }

        #endregion
    }
}
