/*
 * Builds the two query requests of this service version, a batch query by protocol and an invoice
 * query by RPS, sends them, and copies what each reply holds onto the CAD_NFSe record passed in.
 * Each entry point builds a request object, serializes it to a temporary XML file in the query
 * folder, reloads it to replace characters and drop the XML declaration, hands the document to
 * Transmissao, then parses the returned string. A batch reply whose state counts as processed
 * chains into a ConsultaNFSe lookup on the same record. The situation query reruns the batch
 * query, and the request file is deleted only after its reply has been processed.
 */
using System;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System.Xml.Serialization;
using Jalritor.NFS_e.Betha_2_02.Serializacao.servico_nfse;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;

namespace Jalritor.NFS_e.Betha_2_02
{
    class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// Transmissao reads its endpoint URLs from the inherited _servicoNfse, passed to it in
        /// both query methods.
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }
        #region Consultar Lote RPS - Comum a todos os provedores
        /// <summary>
        /// Sends the batch query and applies the reply to nfse; its state, error text and returned
        /// values end up on the record.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio requisicao = Gera_LoteRPS(nfse);

            // Note 150 of company 3 gives consulta_lote_rps150_3.xml; FileMode.Create overwrites a
            // file left with the same name.
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml",
                                      nfse.NumeroNota, nfse.CodEmpresas);


            String strPath = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));

            Stream fs = new FileStream(strPath, FileMode.Create);
            StreamWriter wr = new StreamWriter(fs, Encoding.UTF8);
            // Serializes straight into the file stream; closing it on the next line flushes the
            // bytes before the file is reloaded.
            serializer.Serialize(fs, requisicao);
            fs.Close();

            // If the file is absent nothing is sent and nfse is left unchanged.
            if (File.Exists(strPath))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(strPath);
                // ChildNodes[1] is reached past the first node, the declaration the serializer
                // writes, so the character replacement runs over the children of the request's
                // root element.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                // Removes the declaration when its text is exactly this, so the InnerXml sent as
                // the message body starts at the root element.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace(@"<?xml version=""1.0""?>", string.Empty);
                xmlDoc.Save(strPath);

                Transmissao tra = new Transmissao(_servicoNfse, certificado);
                string retorno = tra.ConsultarLoteRPSEnvio(xmlDoc);
                // The certificate is passed on because processed states start a follow-up invoice
                // lookup.
                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                // The request file is removed only after the reply is processed; an exception
                // before this point leaves it in the query folder.
                File.Delete(strPath);
            }
        }

        /// <summary>
        /// Processa o retorno vindo da prefeitura apra o lote de RPS
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The reply is cleaned with AjustaRetorno before parsing, since LoadXml throws on text
            // that is not well-formed.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Only the first Situacao element counts. Codes 1 to 3 set the state only, 4 and 5
            // also start the invoice lookup, and any other value leaves the state as it was.
            if (xmlDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                string situacao = xmlDoc.GetElementsByTagName("Situacao")[0].InnerText;
                switch (situacao)
                {
                    case "1":
                        nfse.SituacaoInfo = "1 - Não Recebido";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
                        break;
                    case "2":
                        nfse.SituacaoInfo = "2 – Não Processado";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
                        break;
                    case "3":
                        nfse.SituacaoInfo = "3 – Processado com Erro";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;
                    case "4":
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        // The lookup receives this same record, so what it finds is applied to the
                        // nfse being processed here.
                        ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                        consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        ConsultaNFSe consultaNFSe1 = new ConsultaNFSe();
                        consultaNFSe1.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // Error entries are paired by position: Codigo i goes with Mensagem i and, when
            // present, Correcao i, otherwise an empty correction.
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                for (int i = 0, j = xmlDoc.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    codigo = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    // Each Codigo needs a Mensagem at the same position.
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    // A line break goes only between entries; the first is appended straight onto
                    // whatever SituacaoInfo already holds. Two errors A and B give "Erro:A |
                    // Mensagem:… | Correção:…", a new line, then the same for B.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // After the loop codigo holds only the last code, so only the last listed error
                // decides these two cases; E92 replaces the accumulated error text with the
                // waiting message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // E10 and E010 are treated like state 4, including the chained invoice lookup.
                if ((codigo.Equals("E10")) || (codigo.Equals("E010")))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            // Each value is taken from the first matching element only if present, and converted
            // to decimal by ConversorHelper; a missing tag leaves the previous value.
            if (xmlDoc.GetElementsByTagName("Aliquota").Count > 0)
            {
                nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
            }

            if (xmlDoc.GetElementsByTagName("ValorIss").Count > 0)
            {
                nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
            }

            if (xmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
            {
                nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
            }

            if (xmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
            {
                nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
            }
        }

        /// <summary>
        /// Gera a requisição de consulta do lote de RPS
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            // The batch request carries only the provider identification and the protocol stored
            // on the record.
            ConsultarLoteRpsEnvio loteRPS = new ConsultarLoteRpsEnvio();

            #region Identificação do Prestador
            tcIdentificacaoPrestador identificacaoPrestador = loteRPS.Prestador = new tcIdentificacaoPrestador();

            // Count() counts every character, so the value is expected digits only: 11 characters
            // are tagged Cpf, 14 are tagged Cnpj.
            tcCpfCnpj cpfCnpj = new tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            identificacaoPrestador.CpfCnpj = cpfCnpj;

            identificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            #endregion

            #region Protocolo
            // The batch is identified by the protocol already stored on the record.
            loteRPS.Protocolo = nfse.NumeroProtocolo;
            #endregion

            return loteRPS;
        }
        #endregion

        #region Consultar NFS-e por RPS - Comum a todos os provedores
        /// <summary>
        /// Realiza o processo de consulta pela NFSe para a prefeitura
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Same flow as the batch query with its own request and file name; reply processing
            // here takes no certificate and starts no further lookup.
            ConsultarNfseRpsEnvio consultarNfseRpsEnvio = Gera_NFSePorRPS(nfse);

            // Note 150 of company 3 gives consulta_nfse_por_rps_150_3.xml.
            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml",
                                     nfse.NumeroNota, nfse.CodEmpresas);


            String strPath = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));

            Stream fs = new FileStream(strPath, FileMode.Create);
            StreamWriter wr = new StreamWriter(fs, Encoding.UTF8);
            serializer.Serialize(fs, consultarNfseRpsEnvio);
            fs.Close();

            if (File.Exists(strPath))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(strPath);
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace(@"<?xml version=""1.0""?>", string.Empty);
                xmlDoc.Save(strPath);

                Transmissao tra = new Transmissao(_servicoNfse, certificado);
                String retorno = tra.ConsultarNFSeRpsEnvio(xmlDoc);
                ProcessaRetorno_NFSePorRPS(retorno, nfse, path_Arquivos);
                File.Delete(strPath);

            }
        }

        /// <summary>
        /// Turns the reply to the invoice-by-RPS query into state, number, verification code,
        /// stored XML, saved invoice file and returned values; a reply without InfNfse throws
        /// instead.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // The state starts as an error and only a reply with InfNfse switches it to success;
            // the throw at the end leaves it as an error.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfse = XMLHelper.FindNode(xmlDoc.ChildNodes, "InfNfse");

                if (infNfse != null)
                {
                    XmlNode tomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");

                    if (tomador != null)
                    {
                        // The customer document in the reply is compared with the record's own
                        // customer to detect an RPS number already used for an invoice to someone
                        // else.
                        XmlNode cpf_cnpj = XMLHelper.FindNode(tomador.ChildNodes, "CpfCnpj");
                        if (cpf_cnpj != null)
                        {
                            string cpf_cnpj_retorno = string.Empty;

                            XmlNode cpf = XMLHelper.FindNode(cpf_cnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    cpf_cnpj_retorno = cpf.InnerText;
                            }

                            // Cnpj is read after Cpf, so when both are non-empty the Cnpj wins.
                            XmlNode cnpj = XMLHelper.FindNode(cpf_cnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpf_cnpj_retorno = cnpj.InnerText;
                            }

                            // An empty returned document skips the check.
                            if (!string.IsNullOrEmpty(cpf_cnpj_retorno))
                            {
                                // The comparison is exact text, so "12345678901" against
                                // "123.456.789-01" counts as a mismatch and throws.
                                if (!cpf_cnpj_retorno.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));

                            }
                        }
                    }

                    // An empty Numero keeps the NumeroNFSe already on the record.
                    string numeroNfse = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNfse))
                        nfse.NumeroNFSe = numeroNfse;
                }
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                // The cleaned reply text is stored, not the raw string received.
                nfse.RetornoXML = xmlRetorno;

                if (xmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outrasInformacoes = xmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // Appended with a leading space only when not already contained, so repeated
                    // queries do not repeat it; MensagemAdicional must not be null here.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);

                    nfse.OutrasInformacoes = outrasInformacoes;
                    // The same text is stored as both OutrasInformacoes and LinkNfse.
                    nfse.LinkNfse = outrasInformacoes;
                }

                // Uses the NumeroNFSe just set: invoice 1024 of company 3 is saved as
                // NFSe_1024_3.xml in the distribution folder.
                string nomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string strPath = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivo;


                string compNfse = string.Empty;
                if (xmlDoc.GetElementsByTagName("Nfse").Count > 0)
                    compNfse = xmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(compNfse))
                {
                    // From here xmlDoc holds only the Nfse element, so the value lookups below
                    // search just that fragment; without an Nfse element they search the whole
                    // reply.
                    xmlDoc.LoadXml(compNfse);
                    xmlDoc.Save(strPath);
                }

                if (xmlDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }

            }
            else
            {
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Gera a requisição de consulta da NFSe por RPS
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            // The request identifies the provider and the RPS by number, series and type.
            ConsultarNfseRpsEnvio nfseRPS = new ConsultarNfseRpsEnvio();

            #region Identificação do Prestador
            tcIdentificacaoPrestador identificacaoPrestador = nfseRPS.Prestador = new tcIdentificacaoPrestador();

            tcCpfCnpj cpfCnpj = new tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            identificacaoPrestador.CpfCnpj = cpfCnpj;

            identificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            #endregion

            #region Identificação do RPS
            tcIdentificacaoRps identificacaoRPS = nfseRPS.IdentificacaoRps = new tcIdentificacaoRps();

            long numRPS = 0;
            // A non-numeric NumeroRPS becomes 0, and the round trip through long strips leading
            // zeros: "00042" is sent as "42".
            numRPS = long.TryParse(nfse.NumeroRPS, out numRPS) ? numRPS : 0;
            identificacaoRPS.Numero = numRPS.ToString();
            identificacaoRPS.Serie = nfse.SerieRPS;
            // TipoRPS must fit a signed byte (-128 to 127); Convert.ToSByte throws otherwise.
            identificacaoRPS.Tipo = Convert.ToSByte(nfse.TipoRPS);
            #endregion

            return nfseRPS;
        }
        #endregion

        #region Consultar Situação Lote - Comum à todos os provedores
        /// <summary>
        /// The situation query does exactly what the batch query does.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
        #endregion

    }
}
