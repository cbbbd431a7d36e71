/*
 * Queries a municipal NFSe service about one note, either for the status of a submitted batch (by
 * protocol) or for the NFSe issued from an RPS, and writes the answer back into the CAD_NFSe it
 * was given. Each query runs in the same order: a Gera_* method fills the serializer object,
 * XmlSerializer writes it to a file under NFSe_Consulta, and the file is reloaded, cleaned and
 * saved again. Transmissao then wraps the XML in a SOAP envelope, posts it and returns the text of
 * the reply's outputXML element. A ProcessaRetorno_* method reads that text and sets Situacao,
 * SituacaoInfo and the returned amounts; a processed batch either goes on to
 * ProcessaRetorno_NFSePorRPS with the same reply or starts a fresh ConsultaNFSe query.
 */
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Coplan_2_02
{
    /// <summary>
    /// Holds no state of its own; every call gets the note, the issuer certificate and the working
    /// folders as arguments.
    /// </summary>
    class ConsultasNFSe : Consultas
    {
        #region Métodos Internos

        #region Consulta_LoteRPS
        /// <summary>
        /// The send steps below read _servicoNfse for the endpoint URLs; that field comes from the
        /// base class, not from this class.
        /// </summary>
        internal ConsultasNFSe(Entidade.SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        { }

        /// <summary>
        /// Consulta situação de lote de RPS.
        /// </summary>
        /// <param name="nfse"></param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Consultar_LoteRPS(Entidade.CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Monta LoteRPS
            // The batch query carries only the issuer identification and the protocol, so
            // NumeroProtocolo must already be filled in by an earlier batch submission.
            Serializacao.servico_nfse.ConsultarLoteRpsEnvio lote = Gera_LoteRPS(nfse);
            #endregion

            #region Arquivo Schema
            // With NumeroNota 15 and CodEmpresas 2 the file is consulta_lote_rps15_2.xml, so two
            // queries for the same note and company reuse one file name.
            string nomearq = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var diretorio_envio = path_Arquivos.NFSe_Consulta + @"\" + nomearq;
            XmlSerializer mySerializer = new XmlSerializer(typeof(Serializacao.servico_nfse.ConsultarLoteRpsEnvio));

            //to write to a file, use a StreamWriter class
            System.IO.Stream schema = new System.IO.FileStream(diretorio_envio, System.IO.FileMode.Create);
            System.IO.StreamWriter writerForSchema = new System.IO.StreamWriter(schema, System.Text.Encoding.UTF8);
            // Serializes straight to the FileStream. Closing the stream on the next line flushes
            // it and releases the file, so Load can open it afterwards.
            mySerializer.Serialize(schema, lote);
            schema.Close();
            #endregion

            #region Envia solicitação ao serviço da prefeitura
            // FileMode.Create has just made this file, so the request normally goes out. If the
            // file is missing, nothing is sent and nfse is left unchanged.
            if (System.IO.File.Exists(diretorio_envio))
            {
                XmlDocument xmlEleitura = new XmlDocument();
                xmlEleitura.PreserveWhitespace = false;
                xmlEleitura.Load(diretorio_envio);
                // XmlSerializer adds the xsd and xsi namespace declarations to the root by
                // default. This Replace removes them, but only when they appear in exactly this
                // order and spacing.
                xmlEleitura.InnerXml = xmlEleitura.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlEleitura.ChildNodes[0].ChildNodes);
                // Saving keeps the file on disk identical to the XML that is about to be sent.
                xmlEleitura.Save(diretorio_envio);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Transmissao puts InnerXml inside a CDATA section of a CONSULTARLOTERPS envelope
                // and posts it to URLConsultarLoteRPS. It returns the InnerXml of the document
                // parsed from outputXML, which is empty text when the reply has no outputXML
                // element.
                string retorno = transmissao.ConsultarLoteRPSEnvio(xmlEleitura);
                // The certificate is passed on because statuses 4 and 5 can start a second query.
                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                // Reached only when the reply is processed without an exception. If transmission
                // or processing throws, the request file stays in the folder.
                System.IO.File.Delete(diretorio_envio);
            }
            #endregion
        }

        /// <summary>
        /// The status switch, the error block and the amounts block run one after another on the
        /// same reply, so a later block can overwrite Situacao or SituacaoInfo set by an earlier
        /// one.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, Entidade.CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Processa Retorno
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlEleitura = new XmlDocument();

            xmlEleitura.LoadXml(xmlRetorno);

            // Only the first Situacao element in the reply is read, at any depth.
            if (xmlEleitura.GetElementsByTagName("Situacao").Count > 0)
            {
                var codigosituacao = xmlEleitura.GetElementsByTagName("Situacao")[0].InnerText;
                switch (codigosituacao)
                {
                    // Codes 1 to 3 only record the status. Any code outside 1 to 5 reaches default
                    // and leaves nfse as it was.
                    case "1":
                        nfse.SituacaoInfo = "1 - Não Recebido";
                        nfse.Situacao = Entidade.TipoSituacaoNFSe.Nao_Recebido;
                        break;

                    case "2":
                        nfse.SituacaoInfo = "2 – Não Processado";
                        nfse.Situacao = Entidade.TipoSituacaoNFSe.Nao_Processado;
                        break;

                    case "3":
                        nfse.SituacaoInfo = "3 – Processado com Erro";
                        nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Erro;
                        break;
                    case "4":
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        // With status 4, a reply that already contains InfNfse is handled as an
                        // NFSe-by-RPS reply without another network call. A reply without InfNfse
                        // triggers a separate ConsultaNFSe query for the RPS.
                        nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;
                        /* Após a situação do lote ser modificada o sistema consulta a NFSe gerada a partir do RPS
                         * para que possa pegar o XML e gerar o DANFSe. */
                        if (xmlEleitura.GetElementsByTagName("InfNfse").Count > 0)
                        {
                            // ProcessaRetorno_NFSePorRPS first resets Situacao to
                            // Processado_Com_Erro and then sets it back to success, because
                            // InfNfse is known to be present. It also replaces SituacaoInfo, and
                            // it throws if the taker's CPF/CNPJ in the note differs from
                            // nfse.Cli_CPF_CNPJ.
                            ProcessaRetorno_NFSePorRPS(xmlEleitura.InnerXml, nfse, path_Arquivos);
                        }
                        else
                        {
                            new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        }
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // A cancelled note is recorded with the Processado_Com_Sucesso state, with
                        // SituacaoInfo telling it apart, and is then queried again by RPS.
                        nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                    default:
                        break;
                }
            }

            #region Processa Erro
            // Error entries are handled even when a Situacao was found, so both kinds of
            // information can end up in SituacaoInfo.
            if (xmlEleitura.GetElementsByTagName("Codigo").Count > 0)
            {
                string cod = string.Empty;
                string msg = string.Empty;
                string cor = string.Empty;
                int qtd = xmlEleitura.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qtd; i++)
                {
                    cod = xmlEleitura.GetElementsByTagName("Codigo")[i].InnerText;
                    // If the reply has fewer Mensagem than Codigo elements, the indexer returns
                    // null here and InnerText throws a NullReferenceException.
                    msg = xmlEleitura.GetElementsByTagName("Mensagem")[i].InnerText;
                    cor = string.Empty;
                    // Correcao is read from the same parent as Codigo, so an entry without one
                    // leaves it empty.
                    XmlElement noCorrecao = xmlEleitura.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (noCorrecao != null)
                        cor = noCorrecao.InnerText;

                    // The first entry is added without a separator, so it is appended directly
                    // after any text the status switch left in SituacaoInfo. For example, "3 –
                    // Processado com Erro" is followed straight by "Erro:E1 | ...", and later
                    // entries each start on a new line.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, msg, cor);
                }

                #region Erros que devem ser tratados com informações informativas:
                //Verifica se o erro retornado é erro "E92" que significa: que a requisição foi recebida e o RPS gerado com sucesso, mas a NFSE ainda será processada.
                if ((cod.Equals("E92")) || (cod.Equals("E178")))
                {
                    // After the loop cod holds only the last Codigo, so these checks look only at
                    // the last error. A match replaces the whole accumulated message.
                    nfse.Situacao = Entidade.TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //Verifica se o erro retornado é erro "E10" que significa: que a requisição foi recebida e processada com sucesso
                if (cod.Equals("E10") || (cod.Equals("E010")))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;
                    // E10 or E010 is treated like status 4 without InfNfse: success is recorded,
                    // then the NFSe is fetched by RPS.
                    new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
                #endregion
            }
            #endregion

            #region Processa Outras Informações

            // Each amount is read from the first matching tag anywhere in the reply. An amount
            // whose tag is absent keeps its earlier value on nfse.
            if (xmlEleitura.GetElementsByTagName("Aliquota").Count > 0)
            {
                nfse.Ret_Aliquota = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("Aliquota")[0].InnerText);
            }

            if (xmlEleitura.GetElementsByTagName("ValorIss").Count > 0)
            {
                nfse.Ret_ValorIss = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("ValorIss")[0].InnerText);
            }
            if (xmlEleitura.GetElementsByTagName("BaseCalculo").Count > 0)
            {
                nfse.Ret_BaseCalculo = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("BaseCalculo")[0].InnerText);

            }
            if (xmlEleitura.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
            {
                nfse.Ret_ValorTotalLiquido = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
            }
            #endregion

            #endregion
        }

        /// <summary>
        /// Builds the batch-status request from the issuer identification and the protocol; no
        /// other fields are set.
        /// </summary>
        private Serializacao.servico_nfse.ConsultarLoteRpsEnvio Gera_LoteRPS(Entidade.CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarLoteRpsEnvio lote = new Serializacao.servico_nfse.ConsultarLoteRpsEnvio();

            #region Prestador
            // The chained assignment makes the local and lote.Prestador the same object, so the
            // assignments below fill in the request itself.
            Serializacao.servico_nfse.tcIdentificacaoPrestador Prestador = lote.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();
            #region CpfCnpj Prestador
            Serializacao.servico_nfse.tcCpfCnpj cnpj = new Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };
            Prestador.CpfCnpj = cnpj;
            #endregion
            //Inscrição Municipal do Prestador
            long inscricao = 0;
            // A non-numeric registration becomes "0", and leading zeros are dropped: "00123" is
            // sent as "123".
            inscricao = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricao) ? inscricao : 0;
            Prestador.InscricaoMunicipal = inscricao.ToString();
            #endregion
            // Valor do Número do protocolo, retornado pelo serviço solicitando EnviarLoteRps
            lote.Protocolo = nfse.NumeroProtocolo;
            return lote;
        }

        #endregion

        #region Consulta_NFSePorRPS
        /// <summary>
        /// Consulta a NFSe a partir do RPS.
        /// </summary>
        /// <param name="nfse">Objeto NFSe</param>
        /// <param name="certificado">Certificado da Emissora</param>
        /// <param name="path_Arquivos"></param>
        internal override void Consultar_NFSePorRPS(Entidade.CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Monta Consulta NFe Por RPS
            // Same steps as Consultar_LoteRPS, but the request identifies the RPS instead of a
            // protocol.
            Serializacao.servico_nfse.ConsultarNfseRpsEnvio consulta = Gera_NFSePorRPS(nfse);
            #endregion

            #region Arquivo Schema
            // With NumeroNota 15 and CodEmpresas 2 the file is consulta_nfse_por_rps_15_2.xml, so
            // it cannot collide with the batch query file.
            string nomearq = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var diretorio_envio = path_Arquivos.NFSe_Consulta + @"\" + nomearq;
            XmlSerializer mySerializer = new XmlSerializer(typeof(Serializacao.servico_nfse.ConsultarNfseRpsEnvio));

            //to write to a file, use a StreamWriter class
            System.IO.Stream schema = new System.IO.FileStream(diretorio_envio, System.IO.FileMode.Create);
            System.IO.StreamWriter writerForSchema = new System.IO.StreamWriter(schema, System.Text.Encoding.UTF8);
            mySerializer.Serialize(schema, consulta);
            schema.Close();
            #endregion

            #region Envia solicitação ao serviço da prefeitura
            if (System.IO.File.Exists(diretorio_envio))
            {
                XmlDocument xmlEleitura = new XmlDocument();
                xmlEleitura.PreserveWhitespace = false;
                xmlEleitura.Load(diretorio_envio);

                xmlEleitura.InnerXml = xmlEleitura.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlEleitura.ChildNodes[0].ChildNodes);
                xmlEleitura.Save(diretorio_envio);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Goes out in a CONSULTARNFSEPORRPS envelope to URLConsultarNfsePorRPS.
                string retornoSOAP = transmissao.ConsultarNFSeRpsEnvio(xmlEleitura);

                ProcessaRetorno_NFSePorRPS(retornoSOAP, nfse, path_Arquivos);
                // As in the batch query, an exception from processing leaves the request file in
                // place.
                System.IO.File.Delete(diretorio_envio);
            }
            #endregion
        }

        /// <summary>
        /// Trata o objeto que recebe o converte o arquivo XML de resposta em NFSe.
        /// </summary>
        /// <param name="xmlRetorno">Strong com o XML RAW de retorno.</param>
        /// <param name="nfse">Objeto de NFSe para ser tratado com as informações da NFSe.</param>
        /// <param name="path_Arquivos"></param>

        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, Entidade.CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            #region Processa Retorno
            // The reply leads to one of three outcomes: InfNfse present means success, Codigo
            // entries are collected as errors, and anything else throws NFSeCustomException.
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlEleitura = new XmlDocument();
            xmlEleitura.LoadXml(xmlRetorno);
            // The note starts as Processado_Com_Erro with empty info, so any path below that does
            // not set another state keeps it. For example, a reply with only an E160 code ends as
            // an error listing that code.
            nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlEleitura.GetElementsByTagName("InfNfse").Count > 0)
            {
                #region IdentificacaoTomador

                System.Xml.XmlNode nodeInfNfse = UtilNfse.XMLHelper.FindNode(xmlEleitura.ChildNodes, "InfNfse");
                if (nodeInfNfse != null)
                {
                    System.Xml.XmlNode nodeIdentificacaoTomador = UtilNfse.XMLHelper.FindNode(nodeInfNfse.ChildNodes, "IdentificacaoTomador");
                    if (nodeIdentificacaoTomador != null)
                    {
                        System.Xml.XmlNode nodeCpfCnpj = UtilNfse.XMLHelper.FindNode(nodeIdentificacaoTomador.ChildNodes, "CpfCnpj");
                        if (nodeCpfCnpj != null)
                        {
                            string tmp_Cli_CPF_CNPJ = string.Empty;
                            System.Xml.XmlNode nodeCPF = UtilNfse.XMLHelper.FindNode(nodeCpfCnpj.ChildNodes, "Cpf");
                            if (nodeCPF != null)
                                if (!string.IsNullOrEmpty(nodeCPF.InnerText))
                                    tmp_Cli_CPF_CNPJ = nodeCPF.InnerText;

                            // Cnpj is read after Cpf, so when both are filled the Cnpj value is
                            // the one compared.
                            System.Xml.XmlNode nodeCNPJ = UtilNfse.XMLHelper.FindNode(nodeCpfCnpj.ChildNodes, "Cnpj");
                            if (nodeCNPJ != null)
                                if (!string.IsNullOrEmpty(nodeCNPJ.InnerText))
                                    tmp_Cli_CPF_CNPJ = nodeCNPJ.InnerText;

                            if (!string.IsNullOrEmpty(tmp_Cli_CPF_CNPJ))
                            {
                                // This is an exact string comparison. A taker document stored with
                                // different punctuation or padding than the reply counts as a
                                // mismatch and aborts processing with the "RPS already used"
                                // message.
                                if (!tmp_Cli_CPF_CNPJ.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }

                        }
                    }
                    // Numero is required: its lookup is used without a null check. An empty value
                    // keeps the previous NumeroNFSe.
                    string tmp_Numero_NotaFiscalServico = UtilNfse.XMLHelper.FindNode(nodeInfNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(tmp_Numero_NotaFiscalServico))
                        nfse.NumeroNFSe = tmp_Numero_NotaFiscalServico;
                }
                #endregion

                #region Atualiza informações das situações do lote e NF-e
                nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                #endregion

                //XML com TAG CompNfse
                nfse.RetornoXML = xmlRetorno;

                #region Informações da NFSe
                //Parâmetro de verificação da NFSe
                if (xmlEleitura.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlEleitura.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlEleitura.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string linkNfse = xmlEleitura.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The link is appended only when MensagemAdicional does not already contain
                    // it, so repeated queries do not repeat it. "Obs" with link "L" becomes "Obs
                    // L" and stays that way on the next run.
                    if (!nfse.MensagemAdicional.Contains(linkNfse))
                        nfse.MensagemAdicional += string.Format(" {0}", linkNfse);
                    nfse.OutrasInformacoes = linkNfse;
                    nfse.LinkNfse = linkNfse;
                }

                // With NumeroNFSe "77" and CodEmpresas 2 the saved note is NFSe_77_2.xml under
                // NFSe_Distribuicao. A later query for the same note overwrites it.
                var nomearq = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                var diretorio_distribuicao = path_Arquivos.NFSe_Distribuicao + @"\" + nomearq;

                //Extrai o XML da Nfse
                string nota = string.Empty;

                if (xmlEleitura.GetElementsByTagName("Nfse").Count > 0)
                    nota = xmlEleitura.GetElementsByTagName("Nfse").Item(0).OuterXml;

                // Reloading replaces the parsed reply with only the Nfse element. RetornoXML was
                // taken from the string earlier, so it still holds the full reply.
                if (!string.IsNullOrEmpty(nota))
                {
                    xmlEleitura.LoadXml(nota);
                    xmlEleitura.Save(diretorio_distribuicao);
                }


                // These amounts come from the Nfse element when one was found, and otherwise from
                // the whole reply.
                if (xmlEleitura.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (xmlEleitura.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("ValorIss")[0].InnerText);
                }
                if (xmlEleitura.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }
                if (xmlEleitura.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlEleitura.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
                #endregion
            }
            else if (xmlEleitura.GetElementsByTagName("Codigo").Count > 0)
            {
                string cod = string.Empty;
                string msg = string.Empty;
                string cor = string.Empty;
                int qtd = xmlEleitura.GetElementsByTagName("Codigo").Count;

                // Same index-matched error loop as the batch reply, with the same need for
                // Mensagem to line up with Codigo.
                for (int i = 0; i < qtd; i++)
                {
                    cod = xmlEleitura.GetElementsByTagName("Codigo")[i].InnerText;
                    // Mensagem is matched to Codigo by position, exactly as in
                    // ProcessaRetorno_SituacaoLote.
                    msg = xmlEleitura.GetElementsByTagName("Mensagem")[i].InnerText;
                    cor = string.Empty;
                    XmlElement noCorrecao = xmlEleitura.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (noCorrecao != null)
                        cor = noCorrecao.InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, msg, cor);
                }

                #region Erros que devem ser tratados com informações informativas:
                //Verifica se o erro retornado é erro "E92" que significa: que a requisição foi recebida e o RPS gerado com sucesso, mas a NFSE ainda será processada.
                if ((cod.Equals("E92")) || (cod.Equals("E178")))
                {
                    // As in the batch reply, only the last code is checked, and a match replaces
                    // the accumulated error text.
                    nfse.Situacao = Entidade.TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //Verifica se o erro retornado é erro "E10" que significa: que a requisição foi recebida e processada com sucesso
                if ((cod.Equals("E10")) || (cod.Equals("E010")))
                {
                    // Only the text changes here. Situacao keeps the Processado_Com_Erro value set
                    // at the start of this method.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }
                #endregion
            }
            else
            {
                // Thrown when the reply has neither InfNfse nor Codigo. The caller's File.Delete
                // is then skipped.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
            #endregion
        }

        /// <summary>
        /// Builds the request from the issuer identification plus the RPS number, series and type.
        /// Unlike Gera_LoteRPS, the municipal registration is sent unparsed.
        /// </summary>
        Serializacao.servico_nfse.ConsultarNfseRpsEnvio Gera_NFSePorRPS(Entidade.CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarNfseRpsEnvio consulta = new Serializacao.servico_nfse.ConsultarNfseRpsEnvio();

            #region Prestador
            Serializacao.servico_nfse.tcIdentificacaoPrestador Prestador = consulta.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();
            #region CpfCnpj Prestador
            Serializacao.servico_nfse.tcCpfCnpj cnpj = new Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };
            Prestador.CpfCnpj = cnpj;
            #endregion
            //Inscrição Municipal do Prestador
            Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            #endregion

            #region IdentificacaoRps
            Serializacao.servico_nfse.tcIdentificacaoRps IdentificacaoRps = consulta.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps();
            long nota = 0;
            // A NumeroRPS of "0042" is sent as "42", and a non-numeric value is sent as "0".
            nota = long.TryParse(nfse.NumeroRPS, out nota) ? nota : 0;

            //Número do RPS.
            IdentificacaoRps.Numero = nota.ToString();
            //Série do RPS.
            IdentificacaoRps.Serie = nfse.SerieRPS;
            //Tipo do RPS.
            IdentificacaoRps.Tipo = System.Convert.ToSByte(nfse.TipoRPS);
            #endregion

            // Convert.ToSByte above throws when TipoRPS is outside -128..127, so an invalid type
            // stops the query before any file is written.
            return consulta;
        }
        #endregion

        #region Consulta_SituacaoLote

        /// <summary>
        /// Batch status uses the same request and reply handling as Consultar_LoteRPS.
        /// </summary>
        internal override void Consultar_SituacaoLote(Entidade.CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }

        #endregion

        #endregion
    }
}
