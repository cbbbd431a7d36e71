/*
 * Queries a municipal NFSe web service about a previously sent RPS batch and writes the outcome
 * back onto the CAD_NFSe entity. Each of the three query methods builds a request object,
 * serializes it to a temporary XML file in the configured query folder, reloads and cleans that
 * file, sends it through Transmissao, hands the reply text to a processing routine and then
 * deletes the file. The status routine can start further queries through ConsultaNFSe, and the
 * batch query reuses both reply routines. The entity's Situacao and SituacaoInfo therefore act as
 * shared state that later steps read and overwrite. The endpoint URLs come from the service
 * settings passed to the base constructor and read back as _servicoNfse.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssSJP_1_0.Serializacao.servico_consultar_situacao_lote_rps_envio;
using Jalritor.NFS_e.IssSJP_1_0.Serializacao.servico_consultar_nfse_rps_envio;
using Jalritor.NFS_e.IssSJP_1_0.Serializacao.servico_consultar_lote_rps_envio;
using Jalritor.NFS_e.UtilNfse;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.IssSJP_1_0
{
    class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNfse) :
            base(servicoNfse) { }

        #region Protocolo

        /// <summary>
        /// Consultar o sistuação do lote
        /// </summary>
        /// <param name="nfse">Entidade</param>
        /// <param name="certificado">Certificado</param>
        /// <param name="path_Arquivos">Paths</param>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Builds the status request from the entity's protocol and issuer data before anything
            // touches the disk.
            ConsultarSituacaoLoteRpsEnvio loteMsg = this.Gera_SituacaoLote(nfse);
            // The file name combines note number and company code, so a repeated query for the
            // same note and company reuses the path and FileMode.Create overwrites the old file.
            string strArquivo = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string strNomeArquivo = path_Arquivos.NFSe_Consulta + @"\" + strArquivo;
            XmlSerializer objSerializar = new System.Xml.Serialization.XmlSerializer(typeof(ConsultarSituacaoLoteRpsEnvio));
            Stream streamArquivo = new FileStream(strNomeArquivo, FileMode.Create);
            StreamWriter SW = new System.IO.StreamWriter(streamArquivo, System.Text.Encoding.UTF8);
            // XmlSerializer writes an XML declaration before the root element, which is why the
            // reload below finds the root at ChildNodes[1].
            objSerializar.Serialize(streamArquivo, loteMsg);
            streamArquivo.Close();


            // The whole send sits inside this check; if the file is missing, nothing is sent and
            // the entity is left unchanged.
            if (File.Exists(strNomeArquivo))
            {
                XmlDocument Doc = new XmlDocument();
                Doc.PreserveWhitespace = false;
                Doc.Load(strNomeArquivo);
                // Index 0 is the declaration, so character replacement runs over the root's
                // children before the cleaned document is saved back and sent.
                TextoHelper.SubstituiCaracteresHTML(Doc.ChildNodes[1].ChildNodes);
                Doc.Save(strNomeArquivo);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                // The reply arrives as raw XML text and is parsed only inside the processing
                // routine.
                string RetornoXML = transmissao.ConsultarSituacaoLoteRpsEnvio(Doc);

                this.ProcessaRetorno_SituacaoLote(RetornoXML, nfse, certificado, path_Arquivos);

                // Deletion runs only after processing returns, so an exception from the send or
                // from the processing leaves the request file on disk.
                File.Delete(strNomeArquivo);
            }
        }

        /// <summary>
        /// Processar retorno de situacao do lote
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Special characters are stripped first because LoadXml throws on text that is not
            // well-formed.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument DocReceber = new XmlDocument();
            DocReceber.LoadXml(xmlRetorno);

            // GetElementsByTagName matches the qualified name, so a reply must use exactly the ns1
            // and ns2 prefixes looked up in this method; other prefixes match nothing.
            if (DocReceber.GetElementsByTagName("ns1:Situacao").Count > 0)
            {
                string stSituacao = DocReceber.GetElementsByTagName("ns1:Situacao")[0].InnerText;
                // Statuses 1 to 3 only record the state. Statuses 4 and 5 both mark the entity as
                // processed and immediately start the query by RPS through ConsultaNFSe. Any other
                // value leaves the entity untouched.
                switch (stSituacao)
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
                        ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                        consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        consultaNFSe = new ConsultaNFSe();
                        consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;

                }
            }

            // Error entries are read as parallel lists: the i-th Codigo is paired with the i-th
            // Mensagem and, when one exists, the i-th Correcao.
            if (DocReceber.GetElementsByTagName("ns2:Codigo").Count > 0)
            {
                string Codigo = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                for (int i = 0, n = DocReceber.GetElementsByTagName("ns2:Codigo").Count; i < n; i++)
                {
                    Codigo = DocReceber.GetElementsByTagName("ns2:Codigo")[i].InnerText;
                    Mensagem = DocReceber.GetElementsByTagName("ns2:Mensagem")[i].InnerText;
                    Correcao = string.Empty;
                    if (DocReceber.GetElementsByTagName("ns2:Correcao").Count > i) Correcao = DocReceber.GetElementsByTagName("ns2:Correcao")[i].InnerText;

                    // SituacaoInfo is appended to rather than reset, so any status text set above
                    // stays in front. Only entries after the first get a line break; for example,
                    // codes E1 and E2 give "Erro:E1 | ..." and then a new line with "Erro:E2 |
                    // ...".
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo, Mensagem, Correcao);
                }
                // Any error code marks the entity as failed. After the loop, Codigo holds only the
                // last code read, so the two overrides below look at the last entry alone.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                // E92 replaces all the accumulated messages with a waiting notice and sets the
                // Aguardando state.
                if (Codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 and E010 are handled like status 4: the entity is marked as a success and
                // the NFSe query by RPS starts.
                if (Codigo.Equals("E10") || Codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            else if (nfse.Situacao == Jalritor.NFS_e.Entidade.TipoSituacaoNFSe.Processado_Com_Erro)
            {
                ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
            }
        }

        #endregion

        #region Serializando situação do lote

        /// <summary>
        /// Serializando as informações para enviar a situação do lote
        /// </summary>
        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            // The status request carries the protocol returned when the batch was sent, plus the
            // issuer's identification.
            ConsultarSituacaoLoteRpsEnvio consultarSituacao_Loteenvio = new ConsultarSituacaoLoteRpsEnvio();
            // The chained assignment attaches a new issuer object to the request and keeps a local
            // reference for filling it in.
            Serializacao.servico_consultar_situacao_lote_rps_envio.tcIdentificacaoPrestador identificacaoPrestador = consultarSituacao_Loteenvio.Prestador = new Serializacao.servico_consultar_situacao_lote_rps_envio.tcIdentificacaoPrestador();
            consultarSituacao_Loteenvio.Protocolo = nfse.NumeroProtocolo;
            identificacaoPrestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long insMunicipal = 0;
            // The municipal registration is sent as a normalized number: "00123" becomes "123",
            // and an empty or non-numeric value becomes "0" instead of failing.
            insMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out insMunicipal) ? insMunicipal : 0;

            identificacaoPrestador.InscricaoMunicipal = insMunicipal.ToString();

            return consultarSituacao_Loteenvio;
        }

        #endregion

        #region Protocolo

        /// <summary>
        /// Consultar a NFSe por RPS
        /// </summary>
        /// <param name="nfse">Entidade</param>
        /// <param name="certificado">Certificado</param>
        /// <param name="path_Arquivos">Paths</param>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Same file-based send as the status query, using the RPS request; the different file
            // name lets both queries exist side by side in the folder.
            ConsultarNfseRpsEnvio nfseRpsMsg = this.Gera_NFSePorRPS(nfse);
            string strArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string strNomeArquivo = path_Arquivos.NFSe_Consulta + @"\" + strArquivo;
            XmlSerializer objSerializar = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream streamArquivo = new FileStream(strNomeArquivo, FileMode.Create);
            StreamWriter SW = new System.IO.StreamWriter(streamArquivo, System.Text.Encoding.UTF8);
            objSerializar.Serialize(streamArquivo, nfseRpsMsg);
            streamArquivo.Close();


            if (File.Exists(strNomeArquivo))
            {
                XmlDocument Doc = new XmlDocument();
                Doc.PreserveWhitespace = false;
                Doc.Load(strNomeArquivo);
                TextoHelper.SubstituiCaracteresHTML(Doc.ChildNodes[1].ChildNodes);
                Doc.Save(strNomeArquivo);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string RetornoXML = transmissao.ConsultarNFSeRpsEnvio(Doc);
                // This reply routine throws when no NFSe is returned, and in that case the delete
                // below is skipped.
                this.ProcessaRetorno_NFSePorRPS(RetornoXML, nfse, path_Arquivos);

                File.Delete(strNomeArquivo);
            }
        }

        /// <summary>
        /// Processar retorno de situacao por RPS
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument DocReceber = new XmlDocument();
            DocReceber.LoadXml(xmlRetorno);

            // The entity is set to failed with empty info first, so any exception below leaves it
            // in the error state.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";
            // The reply counts as an issued note only when it contains InfNfse; otherwise the else
            // branch throws.
            if (DocReceber.GetElementsByTagName("ns2:InfNfse").Count > 0)
            {
                XmlNode Resposta = XMLHelper.FindNode(DocReceber.ChildNodes, "ns2:InfNfse");
                if (Resposta != null)
                {
                    // The taker check catches an RPS number already used for another customer: the
                    // taker document in the reply must match the entity's client document.
                    XmlNode Tomador = XMLHelper.FindNode(Resposta.ChildNodes, "ns2:IdentificacaoTomador");
                    if (Tomador != null)
					{
						XmlNode CpfCnpj = XMLHelper.FindNode(Tomador.ChildNodes, "ns2:CpfCnpj");
						if (CpfCnpj != null)
						{                            
                            string _cpf = string.Empty;
                            XmlNode _CPF = XMLHelper.FindNode(CpfCnpj.ChildNodes, "ns2:Cpf");
                            if (_CPF != null)
                            {
                                if (!string.IsNullOrEmpty(_CPF.InnerText))
                                    _cpf = _CPF.InnerText;
                            }
                            // When both Cpf and Cnpj are filled, Cnpj wins because it is read
                            // last.
                            XmlNode _CNPJ = XMLHelper.FindNode(CpfCnpj.ChildNodes, "ns2:Cnpj");
                            if (_CNPJ != null)
                            {
                                if (!string.IsNullOrEmpty(_CNPJ.InnerText))
                                    _cpf = _CNPJ.InnerText;
                            }

                            // An empty document skips the check; otherwise the comparison is an
                            // exact string match.
                            if (!string.IsNullOrEmpty(_cpf))
                            {
                                if (!_cpf.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!",
                                        nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
					}

                    // NumeroNFSe is replaced only by a non-empty value, and it must be set before
                    // the file name below is built from it.
                    string _numero = XMLHelper.FindNode(Resposta.ChildNodes, "ns2:Numero").InnerText;
                    if (!string.IsNullOrEmpty(_numero))
                        nfse.NumeroNFSe = _numero;
                }
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;
                // The verification code and the other information are taken from the first match
                // anywhere in the reply.
                if (DocReceber.GetElementsByTagName("ns2:CodigoVerificacao").Count > 0) nfse.Codigo_Verificacao = DocReceber.GetElementsByTagName("ns2:CodigoVerificacao")[0].InnerText;
                if (DocReceber.GetElementsByTagName("ns2:OutrasInformacoes").Count > 0)
                {
                    string strOut = DocReceber.GetElementsByTagName("ns2:OutrasInformacoes")[0].InnerText;
                    // This check stops repeated queries from appending the same text to
                    // MensagemAdicional a second time.
                    if (!nfse.MensagemAdicional.Contains(strOut))
                        nfse.MensagemAdicional += string.Format(" {0}", strOut);

                    nfse.OutrasInformacoes = strOut;
                    // The same text is also stored as the note's link.
                    nfse.LinkNfse = strOut;
                }
                // The NFSe file is saved in the distribution folder, named after the NFSe number
                // and the company.
                string NomeXmlNfse = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string NomeArquivoNfse = path_Arquivos.NFSe_Distribuicao + @"\" + NomeXmlNfse;
                string _nfse = string.Empty;
                if (DocReceber.GetElementsByTagName("ns2:Nfse").Count > 0)
                    _nfse = DocReceber.GetElementsByTagName("ns2:Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(_nfse))
                {
                    // After this reload, DocReceber holds only the first Nfse element, so the tax
                    // lookups below search that fragment. When no Nfse element exists, they search
                    // the whole reply.
                    DocReceber.LoadXml(_nfse);
                    DocReceber.Save(NomeArquivoNfse);
                }
                if (DocReceber.GetElementsByTagName("ns2:Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(DocReceber.GetElementsByTagName("ns2:Aliquota")[0].InnerText);
                    // The rate is scaled by 100: if the parser reads a returned 0.05, the stored
                    // rate is 5.
                    nfse.Ret_Aliquota = nfse.Ret_Aliquota * 100;
                }
                if (DocReceber.GetElementsByTagName("ns2:ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss =
                        ConversorHelper.RetornaValorDecimal(DocReceber.GetElementsByTagName("ns2:ValorIss")[0].InnerText);
                }
                if (DocReceber.GetElementsByTagName("ns2:BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo =
                        ConversorHelper.RetornaValorDecimal(DocReceber.GetElementsByTagName("ns2:BaseCalculo")[0].InnerText);
                }
                if (DocReceber.GetElementsByTagName("ns2:ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido =
                        ConversorHelper.RetornaValorDecimal(DocReceber.GetElementsByTagName("ns2:ValorLiquidoNfse")[0].InnerText);
                }
            }
            else
            {
                // A reply without InfNfse raises an exception carrying the note number and series,
                // and the entity keeps the error state set above.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!",
                    nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        #endregion

        #region Serializando por RPS

        /// <summary>
        /// Serializando as informações para consultar a NFSe por RPS
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            // The RPS query identifies the note by issuer plus RPS number, series and type; no
            // protocol is sent.
            ConsultarNfseRpsEnvio consultarNfeenvio = new ConsultarNfseRpsEnvio();
            Serializacao.servico_consultar_nfse_rps_envio.tcIdentificacaoPrestador identificacaoPrestador = consultarNfeenvio.Prestador = new Serializacao.servico_consultar_nfse_rps_envio.tcIdentificacaoPrestador();

            identificacaoPrestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long insMunicipal = 0;
            insMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out insMunicipal) ? insMunicipal : 0;

            identificacaoPrestador.InscricaoMunicipal = insMunicipal.ToString();

            Serializacao.servico_consultar_nfse_rps_envio.tcIdentificacaoRps identificacaoRPS = consultarNfeenvio.IdentificacaoRps = new Serializacao.servico_consultar_nfse_rps_envio.tcIdentificacaoRps();
            long idRPS = 0;
            // The RPS number follows the same rule as the registration: leading zeros are dropped
            // and a non-numeric value becomes "0".
            idRPS = long.TryParse(nfse.NumeroRPS, out idRPS) ? idRPS : 0;

            identificacaoRPS.Numero = idRPS.ToString();
            identificacaoRPS.Serie = nfse.SerieRPS;
            // The type goes through Convert.ToSByte with no fallback value, unlike the two numeric
            // fields above.
            identificacaoRPS.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultarNfeenvio;
        }

        #endregion

        #region Protocolo

        /// <summary>
        /// Consultar o lote de RPS
        /// </summary>
        /// <param name="nfse">Entidade</param>
        /// <param name="certificado">Certificado</param>
        /// <param name="path_Arquivos">Paths</param>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Uses the same serialize, clean, send and delete steps as the other two queries, with
            // the batch request built from the stored protocol.
            ConsultarLoteRpsEnvio loteMsg = this.Gera_LoteRPS(nfse);
            string strArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string strNomeArquivo = path_Arquivos.NFSe_Consulta + @"\" + strArquivo;
            XmlSerializer objSerializar = new System.Xml.Serialization.XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream streamArquivo = new FileStream(strNomeArquivo, FileMode.Create);
            StreamWriter SW = new System.IO.StreamWriter(streamArquivo, System.Text.Encoding.UTF8);
            objSerializar.Serialize(streamArquivo, loteMsg);
            streamArquivo.Close();


            if (File.Exists(strNomeArquivo))
            {
                XmlDocument Doc = new XmlDocument();
                Doc.PreserveWhitespace = false;
                Doc.Load(strNomeArquivo);
                TextoHelper.SubstituiCaracteresHTML(Doc.ChildNodes[1].ChildNodes);
                Doc.Save(strNomeArquivo);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                // The routing below is a plain substring test on the reply text, so InfNfse
                // appearing anywhere, with or without a prefix, selects the NFSe routine.
                string RetornoXML = transmissao.ConsultarLoteRPSEnvio(Doc);

                // A lote reply carrying the issued notes is read with the NFSe routine; any other
                // reply goes through the status query's routine, status codes and error handling.
                if (RetornoXML.Contains("InfNfse"))
                    this.ProcessaRetorno_NFSePorRPS(RetornoXML, nfse, path_Arquivos);
                else
                    this.ProcessaRetorno_SituacaoLote(RetornoXML, nfse, certificado, path_Arquivos);

                // As in the other queries, the file stays on disk if either reply routine throws.
                File.Delete(strNomeArquivo);
            }
        }

        #endregion

        #region Serializando consulta do lote

        /// <summary>
        /// Serializando as informações para consultar o lote
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            // Holds the same fields as the status request: issuer CNPJ, the normalized municipal
            // registration and the batch protocol, which is set here after the issuer.
            ConsultarLoteRpsEnvio consultarSituacao_Loteenvio = new ConsultarLoteRpsEnvio();
            Serializacao.servico_consultar_lote_rps_envio.tcIdentificacaoPrestador identificacaoPrestador = consultarSituacao_Loteenvio.Prestador = new Serializacao.servico_consultar_lote_rps_envio.tcIdentificacaoPrestador();
            identificacaoPrestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long insMunicipal = 0;
            insMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out insMunicipal) ? insMunicipal : 0;

            identificacaoPrestador.InscricaoMunicipal = insMunicipal.ToString();
            consultarSituacao_Loteenvio.Protocolo = nfse.NumeroProtocolo;
            return consultarSituacao_Loteenvio;
        }

        #endregion
    }
}
