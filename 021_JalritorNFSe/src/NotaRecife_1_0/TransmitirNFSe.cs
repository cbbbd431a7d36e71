/*
 * Builds a one-RPS batch for the Recife NFS-e service from a CAD_NFSe record, writes it to an XML
 * file, signs it, sends it and updates the record from the reply. Transmitir_NFSe drives the flow:
 * GeraLote fills the batch header, the single RPS, and then its service, provider and taker parts.
 * The result is serialized to disk, reloaded, cleaned, signed, saved and sent through Transmissao,
 * and ProcessaRetorno parses the reply. The nfse object is shared mutable state: GeraLote writes
 * NumeroLote and NumeroRPS, ProcessaRetorno writes protocol, date, Situacao and SituacaoInfo, and
 * Transmitir_NFSe then reads Situacao and Codigo_Verificacao to decide on a follow-up query.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NotaRecife_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.NotaRecife_1_0
{
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {

        }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            EnviarLoteRpsEnvio loteRps = GeraLote(nfse);

            // For NumeroNota 15 and CodEmpresas 3 the name is nfse_lote_15_3.xml. FileMode.Create
            // below replaces any earlier file for the same note and company.
            string nomeLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string finalXml = path_Arquivos.NFSe_Lote + "\\" + nomeLote;

            XmlSerializer serializer = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            Stream stream = new FileStream(finalXml, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);
            // The serializer writes straight to the FileStream, and closing the stream flushes the
            // file before it is reloaded.
            serializer.Serialize(stream, loteRps);
            stream.Close();

            // Signing, sending and reply processing happen only when the serialized file exists on
            // disk.
            if (System.IO.File.Exists(finalXml))
            {
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(finalXml);
                // XmlSerializer writes an XML declaration as the first child node, so index 1 is
                // the EnviarLoteRpsEnvio root element whose descendants get their characters
                // replaced.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                List<string> listXmlNodeExclude = new List<string>();
                // InfRps and the attribute name Id go to the signer; infRps.Id is set in
                // Gerar_Lista_tcRps as R plus the RPS number.
                listXmlNodeExclude.Add("InfRps");
                AssinarNFSe assinar = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                doc = assinar.Assinar(doc, listXmlNodeExclude, "Id");
                // The signed document overwrites the unsigned file before it is transmitted.
                doc.Save(finalXml);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.EnviarLoteRpsEnvio(doc);

                ProcessaRetorno(retorno, nfse, certificado);
                // ProcessaRetorno may already have queried by RPS; this second query, by batch
                // situation, runs only when there was no inconformity and still no verification
                // code.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Updates nfse from the service reply. If there are no Codigo elements, the result is
        /// success and a query by RPS. If there are, the result is an inconformity with one text
        /// line per error. Codes E92 and E10/E010 get special handling.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();
            xDoc.LoadXml(xmlRetorno);

            if (xDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Default state, replaced below when error codes are present.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigoErro = string.Empty;
                string mensagemErro = string.Empty;
                string correcaoErro = string.Empty;

                int count = xDoc.GetElementsByTagName("Codigo").Count;
                // Codigo, Mensagem and Correcao elements are paired by position, so the nth code
                // goes with the nth message.
                for (int i = 0; i < count; i++)
                {
                    codigoErro = xDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagemErro = xDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    if (codigoErro.Equals("E92"))
                    {
                        // This assignment discards lines built in earlier iterations; the error
                        // line for E92 is then appended right after this text.
                        nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                        nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                    }
                    if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))
                    {
                        // E10/E010 is treated as success and triggers a query by RPS. Later codes
                        // in the loop can still append their lines.
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                        consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                    correcaoErro = string.Empty;
                    // Correcao is read only when an element exists at index i. A reply whose Correcao
                    // elements cover only some of the errors leaves the rest empty.
                    if (xDoc.GetElementsByTagName("Correcao").Count > i)
                        correcaoErro = xDoc.GetElementsByTagName("Correcao")[i].InnerText;
                    // Separates error lines from the second one on. For two errors, SituacaoInfo
                    // ends up with two Erro lines joined by a newline.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErro, mensagemErro, correcaoErro);
                }
            }
            else
            {
                nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                ConsultaNFSe consultaNFSe2 = new ConsultaNFSe();
                consultaNFSe2.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// The order matters: Gerar_tcLoteRps creates LoteRps, and Gerar_Lista_tcRps creates the
        /// InfRps. The last three calls attach their parts to that InfRps through its properties.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();

            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            tcInfRps infRps = Gerar_Lista_tcRps(loteRps, nfse);

            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return enviarLoteRps;
        }

        /// <summary>
        /// Cria o Lote de RPS
        /// </summary>
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();
            // The batch number is a 14-digit local timestamp to the second. Two batches built in
            // the same second get the same number.
            string xNumeroLote = DateTime.Now.ToString("yyyyMMddHHmmss");

            nfse.NumeroLote = xNumeroLote.ToString();
            enviarLoteRps.LoteRps.NumeroLote = xNumeroLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            // Hyphens and spaces are removed, so "12 345-6" becomes "123456".
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal.Replace("-", "").Replace(" ", "");
            // Matches the one-element ListaRps created in Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Cria a lista das RPS
        /// </summary>
        private tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The integer form is used for Id and Numero and is written back to nfse.NumeroRPS.
            int iNumRPS = ConversorHelper.Int(nfse.NumeroRPS);

            loteRps.ListaRps = new tcRps[1];

            tcRps tcrps01 = new tcRps();
            loteRps.ListaRps[0] = tcrps01;
            // Gera os dados da RPS.
            tcInfRps infRps = tcrps01.InfRps = new tcInfRps();

            // For RPS number 42 the Id is "R42".
            infRps.Id = string.Format("R{0}", iNumRPS.ToString());
            string serieExportador = nfse.SerieRPS;

            int iNfseTipo = 1;
            // A TipoRPS that does not parse falls back to 1. Convert.ToSByte throws for values
            // above 127.
            iNfseTipo = int.TryParse(nfse.TipoRPS.ToString(), out iNfseTipo) ? iNfseTipo : 1;
            infRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = iNumRPS.ToString(),
                Serie = serieExportador,
                Tipo = Convert.ToSByte(iNfseTipo)
            };
            nfse.NumeroRPS = iNumRPS.ToString();
            infRps.DataEmissao = ConversorHelper.Date(DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"));

            // A missing nature of operation stops batch generation before any XML is written.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int iNatOp = 1;
            // Non-numeric text falls back to 1.
            iNatOp = int.TryParse(nfse.Emi_NaturezaOperacao, out iNatOp) ? iNatOp : 1;
            infRps.NaturezaOperacao = Convert.ToSByte(iNatOp);

            int iOptanteSimpleNacional = 2;
            // Non-numeric text falls back to 2.
            iOptanteSimpleNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out iOptanteSimpleNacional) ? iOptanteSimpleNacional : 2;
            infRps.OptanteSimplesNacional = Convert.ToSByte(iOptanteSimpleNacional);

            // Incentivador cultural is always 2 and Status always 1; neither comes from nfse.
            infRps.IncentivadorCultural = 2;

            infRps.Status = 1;

            return infRps;
        }

        private tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();
            tcValores valores = servico.Valores = new tcValores();

            valores.ValorServicos = nfse.Valor_Total_Servicos;
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            // XmlSerializer emits an optional element only when its matching Specified flag is
            // true, so zero or negative deductions and taxes are left out of the XML.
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

            valores.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2); // 1 = Sim, 2 = Não
            valores.ValorIss = nfse.ISSQN;
            // ValorIss, BaseCalculo, Aliquota and ValorLiquidoNfse are always emitted, even when
            // zero.
            valores.ValorIssSpecified = true;

            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;

            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;

            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;

            // Converts a percentage to a fraction, so 5 becomes 0.05; zero or negative rates
            // become 0.
            valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS / 100 : 0;
            valores.AliquotaSpecified = true;

            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;

            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;

            valores.DescontoCondicionado = 0;
            // DescontoCondicionado is fixed at 0, so this flag is always false and the element is
            // never emitted.
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;

            // Dots are removed from the service code, so "14.01" becomes "1401".
            servico.ItemListaServico = nfse.Cod_Servico.Replace(".", "");
            servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;

            // IncidenciaISSQN "D", in any case, selects the emitter's IBGE municipality; any other
            // value selects the incidence city.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return servico;
        }

        private tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            if (!string.IsNullOrEmpty(nfse.Emi_Inscricao_Municipal))
                prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal.Replace("-", "").Replace(" ", "");
            else
                prestador.InscricaoMunicipal = "0";

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

            // Taker identification is included only when a document is present. The choice counts
            // characters: more than 11 gives Cnpj (for example 14 digits), otherwise Cpf (for
            // example 11 digits).
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = (System.Linq.Enumerable.Count(nfse.Cli_CPF_CNPJ) > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf),
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;

            string cep = nfse.Cli_CEP;
            int iCep = 0;
            // The CEP is emitted only when the whole text parses as an int; text with a hyphen
            // leaves the element out.
            if (int.TryParse(cep, out iCep))
            {
                endereco.Cep = iCep;
                endereco.CepSpecified = true;
            }

            tcContato contato = new tcContato();
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", "");

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                if (nfse.Cli_email.Contains(";"))
                {
                    // With several addresses separated by semicolons, only the first is sent.
                    string[] emails = nfse.Cli_email.Split(';');
                    contato.Email = emails[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }
            // The contact block is always attached, even when neither phone nor email was set.
            tomador.Contato = contato;

            return tomador;
        }
    }
}
