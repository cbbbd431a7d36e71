/*
 * Queries a municipal NFSe web service in the Pronim layout for three things: the processing
 * situation of a lot, a note by its RPS, and a whole RPS lot. It records the outcome on the given
 * CAD_NFSe. Each Consultar_ method builds a request object from the note and serializes it to a
 * file in the consultation folder. It then reloads the file to strip the default namespace and
 * replace characters, sends it through Transmissao, hands the raw response to a ProcessaRetorno_
 * method and deletes the file. Situation and lot responses can chain into further queries through
 * ConsultaNFSe. A response carrying InfNfse ends in ProcessaRetorno_NFSePorRPS, which fills the
 * note's number, verification code and values and saves the Nfse element to the distribution
 * folder.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Pronim = Jalritor.NFS_e.Pronim_1_0.Serializacao.servico_nfse;
using Evvavex.Util;

namespace Jalritor.NFS_e.Pronim_1_0
{
    /// <summary>
    /// Pronim implementation of the base Consultas operations; _servicoNfse, handed to every
    /// Transmissao below, is inherited from the base class.
    /// </summary>
    class ConsultasNFSe : Consultas
    {

        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        { }

        #region Consulta SituacaoLote

        /// <summary>
        /// Asks the service for the state of the lot identified by the note's protocol number, then
        /// updates the note from the answer via ProcessaRetorno_SituacaoLote.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Cria o objeto do XML
            Pronim.ConsultarSituacaoLoteRpsEnvio xmlEnvio = Gera_SituacaoLote(nfse);

            // Define o nome e pasta do arquivo
            string nomeArquivo = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The file name is built only from the note number and company code, so two queries
            // for the same note and company use the same file.
            string arquivoConsulta = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            // Objeto de serialização do XML
            XmlSerializer serializer = new XmlSerializer(typeof(Pronim.ConsultarSituacaoLoteRpsEnvio));
            // FileMode.Create truncates any file left over from an earlier query with the same
            // name.
            Stream fStream = new FileStream(arquivoConsulta, FileMode.Create);
            StreamWriter stream = new StreamWriter(fStream, Encoding.UTF8);

            // Serializa o XML e salva na pasta
            serializer.Serialize(fStream, xmlEnvio);
            // Closing flushes the serialized bytes so the file is complete before it is reloaded
            // below.
            fStream.Close();

            if (File.Exists(arquivoConsulta))
            {
                XmlDocument XMLRetorno = new XmlDocument();
                XMLRetorno.PreserveWhitespace = false;
                // The document is reloaded from disk so the namespace and character cleanup can
                // work on the serialized text.
                XMLRetorno.Load(arquivoConsulta);

                // Inner
                XMLRetorno.InnerXml = XMLRetorno.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd\"", string.Empty);

                // The serializer writes an XML declaration first, so ChildNodes[1] is the root
                // element whose children get their characters replaced.
                TextoHelper.SubstituiCaracteresHTML(XMLRetorno.ChildNodes[1].ChildNodes);
                XMLRetorno.Save(arquivoConsulta);

                // Transmite a NFSe e pega a resposta
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The cleaned document is what is sent; the municipality code is passed along with
                // it.
                string xmlRetorno = transmissao.ConsultarSituacaoLoteRpsEnvio(XMLRetorno, nfse.Emi_Cod_MunicipioIBGE);

                // Processa a resposta
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado,path_Arquivos);

                // Reached only when transmission and processing did not throw; otherwise the
                // request file stays in the consultation folder.
                File.Delete(arquivoConsulta);
            }
        }

        /// <summary>
        /// Reads a situation or lot response and sets Situacao and SituacaoInfo on the note.
        /// Depending on the content, it may start a follow-up query or delegate to
        /// ProcessaRetorno_NFSePorRPS.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Special characters are removed first so LoadXml can parse the service's raw text.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument XMLRetorno = new XmlDocument();
            XMLRetorno.LoadXml(xmlRetorno);

            // Only the first Situacao element is used.
            if (XMLRetorno.GetElementsByTagName("Situacao").Count > 0)
            {
                string Situacao = XMLRetorno.GetElementsByTagName("Situacao")[0].InnerText;

                // A value outside 1 to 5 leaves the note's situation as it was.
                switch (Situacao)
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
                        // For municipality code 4309407 the follow-up is a lot RPS query; every
                        // other municipality gets a query by RPS.
                        if (nfse.Emi_Cod_MunicipioIBGE == 4309407)
                        {
                            ConsultaNFSe consulta = new ConsultaNFSe();
                            consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps); // ConsultarLoteRps
                        }
                        else
                            new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    // A cancelled note is still marked Processado_Com_Sucesso and is queried again
                    // so its data is loaded.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        if (nfse.Emi_Cod_MunicipioIBGE == 4309407)
                            new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                        else
                            new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                }
            }

            // An error list in the response takes priority over the InfNfse and retry branches
            // below.
            if (XMLRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                string Codigo = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                // The count is taken from Codigo; Mensagem is read at the same index, assuming one
                // message per code.
                int Count = XMLRetorno.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < Count; i++)
                {
                    Codigo = XMLRetorno.GetElementsByTagName("Codigo")[i].InnerText;
                    Mensagem = XMLRetorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;

                    // Correcao is optional, so it is read only when there are enough elements for
                    // this index.
                    if (XMLRetorno.GetElementsByTagName("Correcao").Count > i)
                        Correcao = XMLRetorno.GetElementsByTagName("Correcao")[i].InnerText;

                    // Each error after the first goes on its own line. With two errors,
                    // SituacaoInfo ends as "Erro:A | Mensagem:... | Correção:..." + newline +
                    // "Erro:B | ...". That text is appended to whatever the switch above wrote.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo
                                               , Mensagem
                                               , Correcao);
                }
                #region Códigos para tratar Erros

                // Aguardando autorização de envio das NFSe-RPS.
                if (Codigo.Equals("E92"))
                {
                    // Codigo still holds the last code from the loop, so only the last error
                    // decides these branches. For codes E4 then E92, the whole error text is
                    // replaced by the waiting message.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // NFSe autorizada anteriormente. Será realizada consulta;
                if (Codigo.Equals("E10") || Codigo.Equals("E010"))
                {
                    // E10 or E010 means the note was already authorized, so it is marked
                    // successful and fetched by RPS to load its data.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
                #endregion
            }
            // Ler retorno da consultaNFse
            else if (XMLRetorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                // Without errors, a response that already holds InfNfse is read as a full note.
                // Failing that, a note whose situation is Processado_Com_Erro (possibly set by the
                // switch above) triggers a lot RPS query.
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
            }
            // Tenta consultar a nota caso ela n tenha sido processada devidamente
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
        }

        /// <summary>
        /// Builds the situation request from the issuer's CNPJ, municipal registration and the
        /// note's protocol number.
        /// </summary>
        private Pronim.ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            Pronim.ConsultarSituacaoLoteRpsEnvio xmlEnvio = new Pronim.ConsultarSituacaoLoteRpsEnvio();

            Pronim.tcIdentificacaoPrestador Prestador = xmlEnvio.Prestador = new Pronim.tcIdentificacaoPrestador();

            xmlEnvio.Protocolo = nfse.NumeroProtocolo;

            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long InscricaoMunicipal = 0;
            // A registration that does not parse as long is sent as "0", and leading zeros are
            // dropped ("00123" becomes "123").
            InscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;
            Prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();

            return xmlEnvio;
        }

        #endregion Consulta SituacaoLote

        #region Consulta NFSe Por RPS

        /// <summary>
        /// Asks the service for the note issued from the note's RPS number, series and type, and
        /// loads the result via ProcessaRetorno_NFSePorRPS.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Cria o objeto do XML
            Pronim.ConsultarNfseRpsEnvio xmlEnvio = Gera_NFSePorRPS(nfse);

            // Define o nome e pasta do arquivo
            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoConsulta = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            // Objeto de serialização do XML
            XmlSerializer serializer = new XmlSerializer(typeof(Pronim.ConsultarNfseRpsEnvio));
            Stream fStream = new FileStream(arquivoConsulta, FileMode.Create);
            StreamWriter stream = new StreamWriter(fStream, Encoding.UTF8);

            // Serializa o XML e salva na pasta
            serializer.Serialize(fStream, xmlEnvio);
            fStream.Close();

            if (File.Exists(arquivoConsulta))
            {
                XmlDocument XMLRetorno = new XmlDocument();
                XMLRetorno.PreserveWhitespace = false;
                XMLRetorno.Load(arquivoConsulta);

                // Inner
                XMLRetorno.InnerXml = XMLRetorno.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd\"", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(XMLRetorno.ChildNodes[1].ChildNodes);
                XMLRetorno.Save(arquivoConsulta);

                // Transmite a NFSe e pega a resposta
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The response is a raw XML string handed straight to the processing method.
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(XMLRetorno, nfse.Emi_Cod_MunicipioIBGE);

                // Processa a resposta
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);


                File.Delete(arquivoConsulta);
            }
        }

        /// <summary>
        /// Fills the note from a response that must contain InfNfse. Without InfNfse it throws
        /// NFSeCustomException. It also throws when the borrower's document differs from the note's
        /// client, treating that as an RPS number already used by another note.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument XMLRetorno = new XmlDocument();
            XMLRetorno.LoadXml(xmlRetorno);

            // The note starts as an error with empty info and is switched to success only once
            // InfNfse has been read.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (XMLRetorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                // Each step down InfNfse, IdentificacaoTomador and CpfCnpj is null-checked, so a
                // missing borrower block skips the client check.
                XmlNode nodeInfNFSe = XMLHelper.FindNode(XMLRetorno.ChildNodes, "InfNfse");
                if (nodeInfNFSe != null)
                {
                    XmlNode nodeIdentificacaoTomador = XMLHelper.FindNode(nodeInfNFSe.ChildNodes, "IdentificacaoTomador");
                    if (nodeIdentificacaoTomador != null)
                    {
                        XmlNode nodeCpfCnpj = XMLHelper.FindNode(nodeIdentificacaoTomador.ChildNodes, "CpfCnpj");
                        if (nodeCpfCnpj != null)
                        {
                            string cpfCnpj = string.Empty;
                            XmlNode nodeCpf = XMLHelper.FindNode(nodeCpfCnpj.ChildNodes, "Cpf");
                            if (nodeCpf != null)
                            {
                                if (!string.IsNullOrEmpty(nodeCpf.InnerText))
                                    cpfCnpj = nodeCpf.InnerText;
                            }
                            // Cnpj is read after Cpf, so when both are filled the Cnpj wins.
                            XmlNode nodeCnpj = XMLHelper.FindNode(nodeCpfCnpj.ChildNodes, "Cnpj");
                            if (nodeCnpj != null)
                            {
                                if (!string.IsNullOrEmpty(nodeCnpj.InnerText))
                                    cpfCnpj = nodeCnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpj))
                            {
                                // The comparison is exact string equality, so the stored client
                                // document must use the same formatting as the service's value.
                                if (!cpfCnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // Numero NFSe
                    string numeroNfse = XMLHelper.FindNode(nodeInfNFSe.ChildNodes, "Numero").InnerText;
                    // An empty Numero keeps the note's previous NFSe number.
                    if (!string.IsNullOrEmpty(numeroNfse))
                        nfse.NumeroNFSe = numeroNfse;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                // The cleaned response text, not the original, is what is kept on the note.
                nfse.RetornoXML = xmlRetorno;

                if (XMLRetorno.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = XMLRetorno.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (XMLRetorno.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string OutrasInformacoes = XMLRetorno.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The text is appended only when not already present, so repeated queries do
                    // not duplicate it in MensagemAdicional.
                    if (!nfse.MensagemAdicional.Contains(OutrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", OutrasInformacoes);

                    nfse.OutrasInformacoes = OutrasInformacoes;

                    #region Link Nota
                    // The link field receives the same OutrasInformacoes text.
                    nfse.LinkNfse = OutrasInformacoes;
                    #endregion
                }

                #region Salvar XML
                // The saved file is named after the NFSe number just read, in the distribution
                // folder.
                string nomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string arquivoConsulta = path_Arquivos.NFSe_Distribuicao + @"\" + nomeArquivo;

                string conteudoXML = string.Empty;
                if (XMLRetorno.GetElementsByTagName("Nfse").Count > 0)
                    conteudoXML = XMLRetorno.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(conteudoXML))
                {
                    // XMLRetorno is replaced by the Nfse element alone, so the value reads below
                    // search only inside it. When Nfse is absent, they search the whole response.
                    XMLRetorno.LoadXml(conteudoXML);
                    XMLRetorno.Save(arquivoConsulta);
                } 
                #endregion

                // RetornaValorDecimal converts each tag's text; absent tags leave the note's
                // earlier values.
                if (XMLRetorno.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = XMLRetorno.GetElementsByTagName("Aliquota")[0].InnerText.RetornaValorDecimal();
                }

                if (XMLRetorno.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = XMLRetorno.GetElementsByTagName("ValorIss")[0].InnerText.RetornaValorDecimal();
                }

                // When ValorIss is zero or missing, the withheld ISS value is used instead.
                if (Evvavex.Util.ConversorHelper.Decimal(nfse.Ret_ValorIss.ToString())==decimal.Zero)
                {
                    if (XMLRetorno.GetElementsByTagName("ValorIssRetido").Count > 0)
                        nfse.Ret_ValorIss = XMLRetorno.GetElementsByTagName("ValorIssRetido")[0].InnerText.RetornaValorDecimal();
                }

                if (XMLRetorno.GetElementsByTagName("BaseCalculo").Count > 0)
                {                    
                    nfse.Ret_BaseCalculo = XMLRetorno.GetElementsByTagName("BaseCalculo")[0].InnerText.RetornaValorDecimal();
                }

                if (XMLRetorno.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = XMLRetorno.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText.RetornaValorDecimal();
                }
            }
            else
            {
                // Reached when the response has no InfNfse at all; the note keeps the error state
                // set above.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Builds the query-by-RPS request: issuer identification plus the RPS number, series and
        /// type.
        /// </summary>
        private Pronim.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse )
        {

            Pronim.ConsultarNfseRpsEnvio xmlEnvio = new Pronim.ConsultarNfseRpsEnvio();

            Pronim.tcIdentificacaoPrestador Prestador = xmlEnvio.Prestador = new Pronim.tcIdentificacaoPrestador();
            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long InscricaoMunicipal = 0;
            InscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;
            Prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();


            Pronim.tcIdentificacaoRps identificacaoRps = xmlEnvio.IdentificacaoRps = new Pronim.tcIdentificacaoRps();

            long Numero = 0;
            // A non-numeric RPS number becomes "0", and leading zeros are removed ("0045" becomes
            // "45").
            Numero = long.TryParse(nfse.NumeroRPS, out Numero) ? Numero : 0;
            identificacaoRps.Numero = Numero.ToString();
            identificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws OverflowException for values outside -128 to 127.
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return xmlEnvio;
        }

        

        #endregion Consulta NFSe Por RPS

        #region Consulta LoteRPS

        /// <summary>
        /// Asks the service for the whole lot by protocol number. The response goes through
        /// ProcessaRetorno_SituacaoLote, so its errors, InfNfse and retry handling apply here too.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Cria o objeto do XML
            Pronim.ConsultarLoteRpsEnvio xmlEnvio = Gera_LoteRPS(nfse);

            // Define o nome e pasta do arquivo
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoConsulta = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            // Objeto de serialização do XML
            XmlSerializer serializer = new XmlSerializer(typeof(Pronim.ConsultarLoteRpsEnvio));
            Stream fStream = new FileStream(arquivoConsulta, FileMode.Create);
            StreamWriter stream = new StreamWriter(fStream, Encoding.UTF8);

            // Serializa o XML e salva na pasta
            serializer.Serialize(fStream, xmlEnvio);
            fStream.Close();

            if (File.Exists(arquivoConsulta))
            {
                XmlDocument XMLRetorno = new XmlDocument();
                XMLRetorno.PreserveWhitespace = false;
                XMLRetorno.Load(arquivoConsulta);

                // Inner
                XMLRetorno.InnerXml = XMLRetorno.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd\"", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(XMLRetorno.ChildNodes[1].ChildNodes);
                XMLRetorno.Save(arquivoConsulta);

                // Transmite a NFSe e pega a resposta
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Sent through the lot RPS operation of the query client.
                string xmlRetorno = transmissao.ConsultarLoteRPSEnvio(XMLRetorno, nfse.Emi_Cod_MunicipioIBGE);

                // Processa a resposta
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(arquivoConsulta);
            }
        }

        /// <summary>
        /// Builds the lot request from the issuer's CNPJ, parsed municipal registration
        /// (non-numeric becomes "0") and the protocol number.
        /// </summary>
        private Pronim.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            Pronim.ConsultarLoteRpsEnvio xmlEnvio = new Pronim.ConsultarLoteRpsEnvio();

            Pronim.tcIdentificacaoPrestador Prestador = xmlEnvio.Prestador = new Pronim.tcIdentificacaoPrestador();

            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long InscricaoMunicipal = 0;
            InscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;
            Prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();

            xmlEnvio.Protocolo = nfse.NumeroProtocolo;

            return xmlEnvio;
        }

        #endregion Consulta LoteRPS

    }
}
