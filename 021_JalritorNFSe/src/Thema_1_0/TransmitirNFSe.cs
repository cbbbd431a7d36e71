/*
 * Builds a one-RPS batch request from a CAD_NFSe record, writes it to an XML file in the batch
 * folder, signs it, sends it to the web service and writes the reply back onto the same record.
 * Transmitir_NFSe drives the flow. GeraLote assembles the object tree: Gerar_Lista_tcRps creates
 * the tcInfRps that the service, provider and customer helpers then fill, so it must run before
 * them. ProcessaRetorno reads protocol, receipt time and error codes from the reply into nfse.
 * Depending on the result, ProcessaRetorno or the caller runs a ConsultaNFSe query. The nfse
 * object is shared state: NumeroLote, NumeroRPS, Situacao and SituacaoInfo are all rewritten along
 * the way.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System.IO;
using Jalritor.NFS_e.Thema_1_0.Serializacao.servico_nfse;
using servico_nfse = Jalritor.NFS_e.Thema_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.Thema_1_0.Serializacao;
using System.Xml.Serialization;
using System.Xml;
using Evvavex.Util;

namespace Jalritor.NFS_e.Thema_1_0
{
    /// <summary>
    /// Thema_1_0 transmitter; _servicoNfse, used when sending, is inherited from Transmitir.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {

        internal TransmitirNFSe(SIS_ServicoNFSe servicoNFSe) 
            : base(servicoNFSe) { }

        /// <summary>
        /// The whole send happens in one call: build, serialize, sign, send, parse and possibly
        /// query. Nothing is returned; every outcome is recorded on nfse.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            servico_nfse.EnviarLoteRpsEnvio enviarLote = GeraLote(nfse);

            // The file name comes from note number and company code, e.g. NumeroNota 15 and
            // CodEmpresas 3 give nfse_lote_15_3.xml; FileMode.Create overwrites an earlier file
            // for the same note.
            string nomeArqEnvio = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoArqEnvio = path_Arquivos.NFSe_Lote + "\\" + nomeArqEnvio;

            XmlSerializer ser = new XmlSerializer(typeof(servico_nfse.EnviarLoteRpsEnvio));
            Stream fs = new FileStream(caminhoArqEnvio, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, Encoding.UTF8);
            ser.Serialize(fs, enviarLote);
            fs.Close();

            // When the file is absent nothing is signed or sent, and nfse keeps only the numbers
            // GeraLote wrote.
            if (File.Exists(caminhoArqEnvio))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminhoArqEnvio);
                // ChildNodes[1] is taken as the root element, after the XML declaration at index
                // 0. Character substitution must happen before signing, since any text change
                // after Assinar would no longer match the signature.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // These ids are the "R…" and "L…" values set in GeraLote; InfRps is listed before
                // LoteRps, the element that contains it.
                List<string> tagName = new List<string>() { "InfRps", "LoteRps" };
                AssinarNFSe assinarXml = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = assinarXml.Assinar(xmlDoc, tagName, "id");
                // The signed document overwrites the unsigned file, so the file on disk matches
                // what is sent.
                xmlDoc.Save(caminhoArqEnvio);

                Transmissao transmitir = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmitir.EnviarLoteRpsEnvio(xmlDoc);
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // A follow-up batch-status query runs whenever the reply was not a rejection and
                // no verification code is on nfse yet, including after the E10 branch below.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade 
                    && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Success is assumed first and replaced by Inconformidade as soon as the reply holds any
        /// Codigo element.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Cleaning comes before LoadXml, which throws on malformed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            if (xmlRet.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlRet.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmlRet.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlRet.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // A reply with no Codigo element counts as success even if it carries no protocol.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            if (xmlRet.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigo = string.Empty, mensagem = string.Empty, correcao = string.Empty;
                // Codigo, Mensagem and Correcao are paired by position across the whole reply.
                // Every Codigo needs a Mensagem at the same index; Correcao may be missing and
                // then stays empty.
                int qdt = xmlRet.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qdt; i++)
                {
                    codigo = xmlRet.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlRet.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (xmlRet.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlRet.GetElementsByTagName("Correcao")[i].InnerText;

                    // Entries go onto SituacaoInfo with +=, so earlier text on the record is kept.
                    // Example: two errors give two "Erro:… | Mensagem:… | Correção:…" lines
                    // separated by a newline.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }
               
                // Only the last code read in the loop is tested here and below. E92 replaces the
                // accumulated error text with a waiting message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 is treated as success. The note is then fetched by RPS, and the
                // caller's check may run a second, batch-based query.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consultaXml = new ConsultaNFSe();
                    consultaXml.Consultar(nfse, certificado, 
                        TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        /// <summary>
        /// The last three helpers attach their parts to infRps themselves, so their return values
        /// are not needed.
        /// </summary>
        private servico_nfse.EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            servico_nfse.EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            tcInfRps infRps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return enviarLoteRps;
        }

        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            // NumeroLote is written back unchanged, and its value feeds both the id and the
            // number; e.g. "42" gives id "L42". A null value throws at ToString.
            string numero_lote = nfse.NumeroLote;

            nfse.NumeroLote = numero_lote.ToString();
            enviarLoteRps.LoteRps.id = string.Format("L{0}", numero_lote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numero_lote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Fixed at 1 to match the single-element ListaRps built next.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        private tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The number is normalized through ConversorHelper.Int and stored back on nfse below,
            // so the record holds what was sent; e.g. 7 gives id "R7".
            int numero_rps = ConversorHelper.Int(nfse.NumeroRPS);

            //RPS
            tcRps[] listaRps = loteRps.ListaRps = new tcRps[1];
            tcRps rps = new tcRps();
            listaRps[0] = rps;

            tcInfRps infRps = rps.InfRps = new tcInfRps();
            infRps.id = string.Format("R{0}", numero_rps.ToString());

            
            string serie = nfse.SerieRPS;
            int tipoRPS = 1;
            // An unparsable TipoRPS falls back to 1; Convert.ToSByte throws OverflowException
            // above 127.
            tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ?
                tipoRPS : 1;


            infRps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = numero_rps.ToString(),
                Serie = serie,
                Tipo = Convert.ToSByte(tipoRPS)
            };

            nfse.NumeroRPS = numero_rps.ToString();
            // The emission date is the local clock at send time, not a date stored on nfse.
            infRps.DataEmissao = DateTime.Now;

            // A missing operation nature stops the send before any file is written.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int Emi_NaturezaOperacao = 1;

            // Only the digits are parsed; when that fails the value defaults to 1.
            Emi_NaturezaOperacao = int.TryParse(TextoHelper.SomenteNumeros(nfse.Emi_NaturezaOperacao),
                out Emi_NaturezaOperacao) ?
                 Emi_NaturezaOperacao : 1;

            infRps.NaturezaOperacao = Convert.ToSByte(Emi_NaturezaOperacao);

            
            // The value is always assigned but only serialized when positive, through
            // XmlSerializer's Specified flag.
            infRps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps.RegimeEspecialTributacaoSpecified = true;

            int sn = 2;
            // An unparsable OptanteSimplesNacional falls back to 2.
            sn = int.TryParse(nfse.Emi_OptanteSimplesNacional, out sn) ? sn : 2;
            infRps.OptanteSimplesNacional = Convert.ToSByte(sn);
            infRps.IncentivadorCultural = 2;

            infRps.Status = 1;

            return infRps;
        }

        /// <summary>
        /// Optional amounts are emitted only when positive, through their Specified flags;
        /// ValorIss, BaseCalculo, Aliquota and ValorLiquidoNfse are always emitted, even at zero.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();
            tcValores valores = servico.Valores = new tcValores();
            valores.ValorServicos = nfse.Valor_Total_Servicos;
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
            valores.ValorPis = nfse.PIS;
            valores.ValorPisSpecified = nfse.PIS > 0 ? true : false;
            valores.ValorCofins = nfse.Cofins;
            valores.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
            valores.ValorInss = nfse.INSS;
            valores.ValorInssSpecified = nfse.INSS > 0 ? true : false;
            valores.ValorIr = nfse.IRRF;
            valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
            valores.ValorCsll = nfse.CSLL;
            valores.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;
            // 1 when any ISS is retained, otherwise 2.
            valores.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.ValorIss = nfse.ISSQN;
            valores.ValorIssSpecified = true;// do not change this
            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;
            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;//do not change this
            // AliquotaISS is divided by 100 before sending; non-positive values become 0.
            valores.Aliquota = nfse.AliquotaISS > 0 ? (nfse.AliquotaISS/100) : 0;
            valores.AliquotaSpecified = true;//do not change this
            
            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;//do not change this
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
            // Fixed at 0, so its Specified flag is false and the element is never written.
            valores.DescontoCondicionado = 0;
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;

            servico.ItemListaServico = nfse.Cod_Servico;
            int cnae = 0;
            // CNAE is sent only when it parses as a positive integer.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = (int)cnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }
            // IncidenciaISSQN "D" in any letter case selects the issuer's municipality; any other
            // value selects the incidence city. A null value throws at ToUpper.
            servico.CodigoMunicipio =
                nfse.IncidenciaISSQN.ToUpper() == "D" ?
                nfse.Emi_Cod_MunicipioIBGE :
                nfse.CodCidadeIBGEIncidenciaISSQN;

            servico.Discriminacao =
                UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return servico;
        }

        /// <summary>
        /// The CNPJ is copied as is, while the municipal registration is parsed as a long.
        /// Non-numeric input becomes "0", and leading zeros drop ("00123" → "123"), so it can
        /// differ from the raw value placed on LoteRps.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscMunic = 0;
            inscMunic = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunic) ?
                inscMunic : 0;
            prestador.InscricaoMunicipal = inscMunic.ToString();

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

            // Identification is added only when a CPF/CNPJ exists. The length counts every
            // character, so digits-only input is expected: 11 gives Cpf, 14 gives Cnpj.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador
                {
                    CpfCnpj = new tcCpfCnpj
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ?
                            ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }
            
            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;
            // A missing street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;
            endereco.Uf = nfse.Cli_Estado;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true; //Do not change this
            // For state "EX" the municipality code is set but not serialized.
            if (nfse.Cli_Estado == "EX")
            {
                endereco.CodigoMunicipioSpecified = false;
            }
            string cep = nfse.Cli_CEP;
            int icep = 0;
            // The CEP is sent only if the whole string parses as an int. "12345-678" is omitted,
            // and "01234567" becomes 1234567.
            if (int.TryParse(cep, out icep))
            {
                endereco.Cep = icep;
                endereco.CepSpecified = true;
            }

            tcContato contato = new tcContato();

            // Parentheses and hyphens are stripped but spaces stay: "(11) 9999-0000" becomes "11
            // 99990000".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone
                    .Replace("(", "")
                    .Replace(")", "")
                    .Replace("-", "");
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // From a semicolon-separated list only the first address is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] arrayEmail = nfse.Cli_email.Split(';');
                    contato.Email = arrayEmail[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            // Contato is attached even when both fields are empty.
            tomador.Contato = contato;

            return tomador;
        }
    }
}
