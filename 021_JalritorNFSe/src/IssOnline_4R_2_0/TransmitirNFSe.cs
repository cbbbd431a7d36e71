/*
 * Builds a single-RPS synchronous batch from a CAD_NFSe record, writes it to disk, signs it, sends
 * it and records the outcome on that same record. GeraLote fills the serialisable object tree in a
 * fixed order: batch header, the one RPS declaration, service values, provider and taker.
 * Transmitir_NFSe serialises the tree to a file in the batch folder and reloads it. It strips
 * namespace declarations, signs the document, overwrites the file and passes the result to
 * Transmissao. ProcessaRetorno reads the protocol, receipt date and error list from the reply,
 * sets Situacao and SituacaoInfo, and may start a follow-up query. Some builders also write
 * normalised values back to the record.
 */
using Evvavex.Util;
using Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssOnline_4R_2_0
{
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(Entidade.SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {

        }

        internal override void Transmitir_NFSe(Entidade.CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            EnviarLoteRpsSincronoEnvio enviarLoteRpsEnvio = GeraLote(nfse);
            // For example, note 15 of company 3 gives nfse_lote_15_3.xml; FileMode.Create
            // truncates an existing file, so resending a note replaces its batch file.
            string arquivoDestino = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoSaida = path_Arquivos.NFSe_Lote + "\\" + arquivoDestino;

            XmlSerializer xmlSerializer = new XmlSerializer(typeof(EnviarLoteRpsSincronoEnvio));
            Stream stream = new FileStream(arquivoSaida, FileMode.Create);
            StreamWriter streamWrite = new StreamWriter(stream, Encoding.UTF8);
            xmlSerializer.Serialize(stream, enviarLoteRpsEnvio);
            stream.Close();

            // If no file exists here, nothing is signed or sent and the record keeps its previous
            // state.
            if (System.IO.File.Exists(arquivoSaida))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(arquivoSaida);
                // XmlSerializer puts xsd and xsi declarations on the root; they are removed as
                // text before signing so they are not part of the signed content. Each InnerXml
                // assignment reparses the whole document.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // ChildNodes[1] relies on the XML declaration being node 0 and the root element
                // node 1, as the serializer writes them; substitution runs before signing so the
                // signature covers the substituted text.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                List<string> tagsNaoAssinar = new List<string>() { "LoteRps" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // "Id" names the attribute the signer reads; the builders set it to L plus the
                // batch number and R plus the RPS number.
                xmlDoc = assinar.Assinar(xmlDoc, tagsNaoAssinar, "Id");
                // The signed document overwrites the unsigned file, so the file on disk matches
                // what is sent.
                xmlDoc.Save(arquivoSaida);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string response = transmissao.EnviarLoteRpsEnvio(xmlDoc, nfse);

                // ProcessaRetorno updates nfse in place; a reply that is not well-formed XML makes
                // LoadXml throw, and the exception leaves this method.
                ProcessaRetorno(response, nfse, certificado);

                // The batch query runs only when the reply had no errors and the record still has
                // no verification code; an E92 reply, which sets Aguardando, also passes this
                // test.
                if (nfse.Situacao != Entidade.TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    //Consulta após enviar para a prefeitura, se existe em lote
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Looks up tags by name anywhere in the reply, so nesting does not matter. Situacao starts
        /// as success and is downgraded only when at least one Codigo element exists.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, Entidade.CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                //Só vão cair aqui se estiver com erro nas informações
                nfse.Situacao = Entidade.TipoSituacaoNFSe.Inconformidade;

                string codigo = string.Empty, mensagem = string.Empty, correcao = string.Empty;
                // Codigo and Mensagem are paired by position, so the i-th message is taken as
                // belonging to the i-th code; if there are fewer Mensagem elements, the indexer
                // yields null and InnerText throws.
                for (int i = 0, l = xmlDoc.GetElementsByTagName("Codigo").Count; i < l; i++)
                {
                    codigo = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // Correcao is searched only under the code's own parent, so one error's
                    // correction is never attached to another error.
                    XmlElement noErro = xmlDoc.GetElementsByTagName("Codigo")[i].ParentNode as XmlElement;
                    if (noErro != null && noErro.GetElementsByTagName("Correcao").Count > 0)
                        correcao = noErro.GetElementsByTagName("Correcao")[0].InnerText;

                    // Lines are appended to any text already in SituacaoInfo, one error per line,
                    // in the form Erro:code | Mensagem:text | Correção:text.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // Only the last code in the loop decides these overrides. For example, errors E01
                // then E92 end as Aguardando, while E92 then E01 stay Inconformidade.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = Entidade.TipoSituacaoNFSe.Aguardando;
                    // This replaces the accumulated error lines entirely.
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Both spellings are accepted; the record is marked successful and then queried by
                // RPS, and that query may change it again.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        /// <summary>
        /// Order matters: Gerar_tcLoteRps rewrites nfse.NumeroLote, and Gerar_Lista_tcRps creates
        /// the declaration that the service, provider and taker builders attach their nodes to.
        /// </summary>
        private EnviarLoteRpsSincronoEnvio GeraLote(Entidade.CAD_NFSe nfse)
        {
            EnviarLoteRpsSincronoEnvio enviarLoteRpsEnvio = new EnviarLoteRpsSincronoEnvio();
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRpsEnvio, nfse);
            tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);

            return enviarLoteRpsEnvio;
        }

        #region Gera Nodos LoteRps

        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsSincronoEnvio enviarLoteRps, Entidade.CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            // Keeps the first two characters and everything from index 8, dropping indexes 2 to 7;
            // for example, AB123456789 gives AB + 789 = AB789. A value shorter than 8 characters
            // throws, and the shortened number is written back to the record.
            string _loteRps = (nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8)).ToString();
            nfse.NumeroLote = _loteRps.ToString();

            enviarLoteRps.LoteRps.Id = string.Format("L{0}", _loteRps.ToString());
            enviarLoteRps.LoteRps.NumeroLote = _loteRps.ToString();
            enviarLoteRps.LoteRps.versao = "2.00";
            // The provider is always tagged as Cnpj, whatever the length of Emi_CPF_CNPJ.
            tcCpfCnpj cnpj = new tcCpfCnpj
            {
                Item = nfse.Emi_CPF_CNPJ,
                ItemElementName = ItemChoiceType.Cnpj
            };
            enviarLoteRps.LoteRps.CpfCnpj = cnpj;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Fixed at 1 because ListaRps holds exactly one Rps object.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, Entidade.CAD_NFSe nfse)
        {
            // The converted number drives both the R-prefixed Id and Numero, and it is written
            // back to NumeroRPS below, so the record ends up holding the same form that was sent.
            int numero = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);

            // Caso seja somente 1 nota por lote
            tcLoteRpsListaRps listaRps = loteRps.ListaRps = new tcLoteRpsListaRps();
            listaRps.Rps = new tcDeclaracaoPrestacaoServico();

            tcInfDeclaracaoPrestacaoServico infDps = listaRps.Rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            tcInfRps rps = infDps.Rps = new tcInfRps();
            rps.Id = string.Format("R{0}", numero.ToString());

            string serie = nfse.SerieRPS;
            int tipo = 1;
            // TipoRPS is read through ToString, so any value that prints as an integer is used and
            // anything else falls back to 1; Convert.ToSByte throws above 127.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            rps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = numero.ToString(),
                Serie = serie,
                Tipo = Convert.ToSByte(tipo)
            };

            nfse.NumeroRPS = numero.ToString();
            rps.DataEmissao = Evvavex.Util.ConversorHelper.Date();
            // The code is always assigned but only serialised when positive, because the Specified
            // flag stays false for 0 or less.
            infDps.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            int opsn = 2;
            // A non-numeric value defaults to 2.
            opsn = int.TryParse(nfse.Emi_OptanteSimplesNacional, out opsn) ? opsn : 2;

            infDps.OptanteSimplesNacional = Convert.ToSByte(opsn);
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            // Competencia reuses the emission date set above.
            infDps.Competencia = rps.DataEmissao;
            rps.Status = 1;

            return infDps;
        }

        /// <summary>
        /// Each amount is formatted to two decimals and parsed back, which rounds to cents in the
        /// current culture; for example, 10.456 becomes 10.46. Optional amounts are serialised only
        /// when their Specified flag is true.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, Entidade.CAD_NFSe nfse)
        {
            tcDadosServico servico = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico valores = servico.Valores = new tcValoresDeclaracaoServico();

            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            valores.ValorDeducoesSpecified = (nfse.Outras_Deducoes > 0);
            valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = (nfse.PIS > 0);
            valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = (nfse.Cofins > 0);
            valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = (nfse.INSS > 0);
            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = (nfse.IRRF > 0);
            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = (nfse.CSLL > 0);
            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // This flag tests the rounded value, so 0.004 becomes 0.00 and is omitted; the flags
            // above test the raw field instead.
            valores.OutrasRetencoesSpecified = (valores.OutrasRetencoes > 0);

            // T maps to 1 and any other value to 2, but the element is emitted only when ISS was
            // withheld.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                servico.ResponsavelRetencao = 2;
            }

            servico.ResponsavelRetencaoSpecified = (nfse.ISSQN_Retido > 0);


            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // D means incidence in the issuer's own municipality; any other value uses the
            // separately stored incidence city code.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;

            // 1 when ISS was withheld, otherwise 2.
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            valores.ValorIssSpecified = true;
            valores.AliquotaSpecified = true;

            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = (valores.DescontoIncondicionado > 0);
            // The conditional discount is always zero, so its flag is false and the element is
            // never emitted.
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = (valores.DescontoCondicionado > 0);

            // Only the presence of a dot is checked: 01.05 passes and 0105 throws. Because the
            // exception leaves GeraLote, no file is written and nothing is sent.
            if (!nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formato inválido. Exemplo: 00.00");

            servico.ItemListaServico = nfse.Cod_Servico;

            int cnaeconverter = 0;
            // CNAE is emitted only when it parses to a positive integer.
            if (int.TryParse(nfse.Emi_CNAE, out cnaeconverter))
            {
                if (cnaeconverter > 0)
                {
                    servico.CodigoCnae = cnaeconverter;
                    servico.CodigoCnaeSpecified = true;
                }
            }
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            servico.Discriminacao = UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // A missing nature of operation stops the build; a non-numeric value falls back to 1
            // and becomes ExigibilidadeISS.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int natOp = 1;
            natOp = int.TryParse(nfse.Emi_NaturezaOperacao, out natOp) ? natOp : 1;

            servico.ExigibilidadeISS = Convert.ToSByte(natOp);

            return servico;
        }

        /// <summary>
        /// Uses the same issuer CNPJ and municipal registration as the batch header, so the two
        /// match.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, Entidade.CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infDps.Prestador = new tcIdentificacaoPrestador();

            tcCpfCnpj cnpj = new tcCpfCnpj
            {
                Item = nfse.Emi_CPF_CNPJ,
                ItemElementName = ItemChoiceType.Cnpj
            };
            prestador.CpfCnpj = cnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, Entidade.CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.Tomador = new tcDadosTomador();

            // The identification block is omitted when no document is given. More than 11
            // characters counts as Cnpj, so an unformatted 12345678909 is Cpf, while any longer
            // string, formatted or not, is Cnpj.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = (Enumerable.Count(nfse.Cli_CPF_CNPJ) > 11) ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as 1.
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) endereco.Numero = nfse.Cli_Numero;
            else endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;
            endereco.Cep = nfse.Cli_CEP;

            tcContato contato = new tcContato();
            // Only parentheses, hyphens and underscores are removed, so spaces remain; for
            // example, (11) 9999-0000 becomes 11 99990000.
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                if (
                    nfse.Cli_email.Contains(";"))
                {
                    // Only the first address of a semicolon-separated list is sent.
                    string[] partes = nfse.Cli_email.Split(';');
                    contato.Email = partes[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }
            // Contato is attached even when both phone and email are empty.
            tomador.Contato = contato;

            return tomador;
        }
        #endregion
    }
}
