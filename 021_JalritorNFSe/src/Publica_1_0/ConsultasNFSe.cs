/*
 * Builds, signs, sends and reads back three Publica 1.0 NFSe queries: lot status, NFSe by RPS, and
 * lot contents. Each entry point follows the same path. A Gera_ method fills a serialization
 * object from the CAD_NFSe record, and XmlSerializer writes it to a file in the query folder. The
 * file is reloaded, signed on Prestador through its id attribute, saved, and sent through
 * Transmissao; the reply is then parsed back into fields of the same CAD_NFSe. The request file is
 * deleted only after the reply is processed, so an exception on the way leaves it on disk. The
 * status and lot-contents replies share one parser, which can start follow-up queries through
 * ConsultaNFSe.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using Evvavex.Util;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Cryptography;
using Jalritor.NFS_e.Publica_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.NFSe_Services_Publica_1_0;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.Publica_1_0
{
    /// <summary>
    /// Contém todos os métodos necessários para gerar as solicitações de consultas da NFSe.
    /// </summary>
    class ConsultasNFSe : Consultas
    {
        #region Construtor ...................................................................
        /// <summary>
        /// Hands the municipal service configuration to Consultas; the inherited _servicoNfse is
        /// what each Transmissao built below reads its endpoint URLs from.
        /// </summary>
        internal ConsultasNFSe(Jalritor.NFS_e.Entidade.SIS_ServicoNFSe servicoNFSe)
                                                                : base(servicoNFSe)
        { }
        #endregion ...........................................................................



        #region Consultar Situação do Lote ....................................................
        /// <summary>
        /// Sends a lot-status query for one record and updates that record in place from the reply.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            //Carrega informações do objeto
            Serializacao.servico_nfse.ConsultarSituacaoLoteRpsEnvio loteRps = Gera_SituacaoLote(nfse);

            // The name joins NumeroNota and CodEmpresas; note 15 of company 3 gives
            // consulta_situacao_lote_15_3.xml, so a new query for the same note and company
            // overwrites a leftover file.
            string nomeArquivoXML_envioLoteRPS = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path_envioLoteRPS = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivoXML_envioLoteRPS;

            //Serializa objeto
            XmlSerializer x = new XmlSerializer(typeof(Serializacao.servico_nfse.ConsultarSituacaoLoteRpsEnvio));

            //Gera arquivo nao assinado
            Stream outStream = new FileStream(path_envioLoteRPS, FileMode.Create);
            StreamWriter stwriter = new StreamWriter(outStream, Encoding.UTF8);
            // XmlSerializer writes straight to the FileStream, producing UTF-8 by default.
            x.Serialize(outStream, loteRps);
            // Closing flushes the serialized bytes to disk before the file is read back for
            // signing.
            outStream.Close();

            //Se gerado arquivo nao assinado faz processo de assinatura
            if (File.Exists(path_envioLoteRPS))
            {
                XmlDocument xdoc = new XmlDocument();
                // Insignificant whitespace from the serializer is dropped on load, so the saved
                // and sent document matches what gets signed.
                xdoc.PreserveWhitespace = false;
                xdoc.Load(path_envioLoteRPS);
                // ChildNodes[1] takes the second top-level node, which after the XML declaration
                // is the root element; its children get the replacement before signing, so the
                // signature covers the replaced text.
                TextoHelper.SubstituiCaracteresHTML(xdoc.ChildNodes[1].ChildNodes);
                // Prestador is the element handed to Assinar along with the attribute name "id",
                // whose value Gera_SituacaoLote set to "R" plus the record Id.
                List<string> ns = new List<string> { "Prestador" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps, null);
                xdoc = assinar.Assinar(xdoc, ns, "id");
                // The signed document overwrites the unsigned file at the same path.
                xdoc.Save(path_envioLoteRPS);
                Transmissao envio = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = envio.ConsultarSituacaoLoteRpsEnvio(xdoc);
                // The certificate is passed on because this parser may start further queries that
                // need to sign their own requests.
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);
                File.Delete(path_envioLoteRPS);
            }

        }

        /// <summary>
        /// Reads a status or lot reply by tag name anywhere in the document. A Situacao tag maps
        /// codes 1 to 5 onto Situacao and SituacaoInfo; codes 4 and 5 then fetch the note with a
        /// by-RPS query through ConsultaNFSe. Codigo tags are collected into SituacaoInfo, and the
        /// last code can override the state.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Characters that would break parsing are stripped first, since LoadXml throws on
            // malformed text.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xRetorno = new XmlDocument();
            xRetorno.LoadXml(xmlRetorno);


            if (xRetorno.GetElementsByTagName("Situacao").Count > 0)
            {
                //Trata o retorno de sucesso
                string sit = xRetorno.GetElementsByTagName("Situacao")[0].InnerText;
                // A value outside 1 to 5 matches no case and leaves Situacao and SituacaoInfo as
                // they were.
                switch (sit)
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
                        // A cancelled note gets the same success state as case 4 and differs only
                        // in SituacaoInfo; it is followed by the same by-RPS query.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        ConsultaNFSe consultaNFSeOrigem = new ConsultaNFSe();
                        consultaNFSeOrigem.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;

                }

            }

            // Messages are appended to whatever the switch wrote, and the first one gets no line
            // break; Situacao "3" plus error E4 yields "3 – Processado com Erro" with "Erro:E4 |
            // ..." directly after it.
            if (xRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                // Codigo and Mensagem are matched by position in document order. If the
                // reply has fewer Mensagem nodes than Codigo nodes, the indexer returns null and
                // InnerText throws. Correcao is read from the same parent element as the Codigo,
                // when that element has one.
                for (int i = 0, tamanho = xRetorno.GetElementsByTagName("Codigo").Count; i < tamanho; i++)
                {
                    codigo = xRetorno.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    mensagem = xRetorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    XmlElement mensagemRetorno = xRetorno.GetElementsByTagName("Codigo")[i].ParentNode as XmlElement;
                    if (mensagemRetorno != null && mensagemRetorno.GetElementsByTagName("Correcao").Count > 0) correcao = mensagemRetorno.GetElementsByTagName("Correcao")[0].InnerText;
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // Only the last Codigo seen by the loop counts here; codes E4 then E92 set
                // Aguardando and replace all collected messages with the fixed text.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 as the last code is recorded as success, replacing the collected
                // messages, and the note is fetched by RPS as in case 4.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNota = new ConsultaNFSe();
                    consultaNota.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }
            else
            {
                // With no Codigo tags, a record in the error state (set by case 3 above or already
                // there) starts a ConsultaNFSe run with the lot-query service type.
                if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                {
                    ConsultaNFSe consultaNotaLote = new ConsultaNFSe();
                    consultaNotaLote.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Fills the lot-status request from the record; Gera_LoteRPS fills the same fields for the
        /// lot-contents request.
        /// </summary>
        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            ConsultarSituacaoLoteRpsEnvio loteRps = new ConsultarSituacaoLoteRpsEnvio();
            /*=================IDENTIFICACAO PRESTADOR ===============*/
            tcIdentificacaoPrestador prestador = loteRps.Prestador = new tcIdentificacaoPrestador();
            prestador.id = nfse.Id.ToString();
            // The id is "R" followed by the record Id, so Id 42 gives "R42"; this is the attribute
            // the signature references.
            prestador.id = string.Format("R{0}", prestador.id.ToString());

            loteRps.Protocolo = nfse.NumeroProtocolo;
            // The issuer CPF/CNPJ is sent exactly as stored, with no cleanup.
            prestador.Item = nfse.Emi_CPF_CNPJ;

            // Hyphens and spaces are removed, so "12 345-6" becomes "123456"; a null or empty
            // registration is sent as "0".
            if (!string.IsNullOrEmpty(nfse.Emi_Inscricao_Municipal))
                prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal.Replace("-", "").Replace(" ", "");
            else
                prestador.InscricaoMunicipal = "0";

            return loteRps;
        }
        #endregion ...........................................................................

        #region Consultar NFSe Por RPS .................................................
        /// <summary>
        /// Same build, sign and send path as the lot-status query, with its own file name and
        /// service type. The reply goes to ProcessaRetorno_NFSePorRPS, which takes no certificate
        /// because it starts no further queries.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            //Carrega informações do objeto
            Serializacao.servico_nfse.ConsultarNfseRpsEnvio loteRps = Gera_NFSePorRPS(nfse);

            string nomeArquivoXML_envioLoteRPS = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path_envioLoteRPS = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivoXML_envioLoteRPS;

            //Serializa objeto
            XmlSerializer x = new XmlSerializer(typeof(Serializacao.servico_nfse.ConsultarNfseRpsEnvio));

            //Gera arquivo nao assinado
            Stream outStream = new FileStream(path_envioLoteRPS, FileMode.Create);
            StreamWriter stwriter = new StreamWriter(outStream, Encoding.UTF8);
            x.Serialize(outStream, loteRps);
            outStream.Close();

            //Se gerado arquivo nao assinado faz processo de assinatura
            if (File.Exists(path_envioLoteRPS))
            {
                XmlDocument xdoc = new XmlDocument();
                xdoc.PreserveWhitespace = false;
                xdoc.Load(path_envioLoteRPS);
                TextoHelper.SubstituiCaracteresHTML(xdoc.ChildNodes[1].ChildNodes);
                List<string> ns = new List<string> { "Prestador" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_consultar_nfse_rps, null);
                xdoc = assinar.Assinar(xdoc, ns, "id");
                xdoc.Save(path_envioLoteRPS);
                Transmissao envio = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = envio.ConsultarNFSeRpsEnvio(xdoc);
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
                File.Delete(path_envioLoteRPS);
            }
        }

        /// <summary>
        /// Processa o retorno da Nota Fiscal
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xRetorno = new XmlDocument();
            xRetorno.LoadXml(xmlRetorno);
            // The record is first marked as processed with error and its info cleared, so only a
            // reply containing InfNfse moves it to success; a reply without it throws after these
            // fields were already reset.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            //Manipula Retorno 
            nfse.SituacaoInfo = "";

            if (xRetorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                //Verifica se existe CNPJ ou CPF como tomador diferente, se encontrar lança exceção
                XmlNode ListaNfse = XMLHelper.FindNode(xRetorno.ChildNodes, "InfNfse");
                if((ListaNfse) != null)
                {
                    XmlNode IdentificacaoTomador = XMLHelper.FindNode(ListaNfse.ChildNodes, "IdentificacaoTomador");
                    if ((IdentificacaoTomador) != null)
                    {
                        XmlNode CpfCnpj = XMLHelper.FindNode(IdentificacaoTomador.ChildNodes, "CpfCnpj");
                        if ((CpfCnpj) != null)
                        {
                            string cnpjCpf = string.Empty;
                            XmlNode Cpf = XMLHelper.FindNode(CpfCnpj.ChildNodes, "Cpf");
                            if ((Cpf) != null)
                            {
                                if (!string.IsNullOrEmpty(Cpf.InnerText))
                                    cnpjCpf = Cpf.InnerText;
                            }

                            // When both Cpf and Cnpj carry text, Cnpj wins because it is checked
                            // second.
                            XmlNode Cnpj = XMLHelper.FindNode(CpfCnpj.ChildNodes, "Cnpj");
                            if ((Cnpj) != null)
                            {
                                if (!string.IsNullOrEmpty(Cnpj.InnerText))
                                    cnpjCpf = Cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cnpjCpf))
                            {
                                // Exact string equality is used, so any difference in formatting
                                // from Cli_CPF_CNPJ, such as punctuation or leading zeros, is also
                                // reported as a reused RPS number.
                                if (!cnpjCpf.Equals(nfse.Cli_CPF_CNPJ)) throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    string numeroNfse = XMLHelper.FindNode(ListaNfse.ChildNodes, "Numero").InnerText;
                    // An empty Numero keeps the NumeroNFSe already stored.
                    if (!string.IsNullOrEmpty(numeroNfse)) nfse.NumeroNFSe = numeroNfse;
                }

                //Preenche campos da NFSe
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The cleaned reply text is stored, not the raw string received.
                nfse.RetornoXML = xmlRetorno;

                // Only the first CodigoVerificacao anywhere in the reply is taken.
                if (xRetorno.GetElementsByTagName("CodigoVerificacao").Count > 0) nfse.Codigo_Verificacao = xRetorno.GetElementsByTagName("CodigoVerificacao")[0].InnerText;
                if (xRetorno.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outInformRet = xRetorno.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The text is appended to MensagemAdicional only if not already contained, so
                    // repeated queries don't duplicate it; the same text also goes to
                    // OutrasInformacoes and LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outInformRet))
                        nfse.MensagemAdicional += string.Format(" {0}", outInformRet);
                    nfse.OutrasInformacoes = outInformRet;
                    nfse.LinkNfse = outInformRet;
                }
                //Grava o XML da NFSe Autorizada
                string nomeArquivoXML_NFSe = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // The file is named by NumeroNFSe and CodEmpresas; if no Numero came back, the
                // earlier NumeroNFSe is used.
                string path_NFSe = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivoXML_NFSe;
                string nfseTag = string.Empty;
                if (xRetorno.GetElementsByTagName("Nfse").Count > 0)
                    nfseTag = xRetorno.GetElementsByTagName("Nfse").Item(0).OuterXml;
                if (!string.IsNullOrEmpty(nfseTag))
                {
                    // xRetorno is reloaded with only the first Nfse element, so the tax lookups
                    // below search inside it; without an Nfse tag they search the whole reply.
                    xRetorno.LoadXml(nfseTag);
                    xRetorno.Save(path_NFSe);
                }

                /*---------Grava Retorno Impostos--------*/
                if (xRetorno.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Each tax value takes the first matching tag and is converted by
                    // ConversorHelper.RetornaValorDecimal.
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xRetorno.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (xRetorno.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xRetorno.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xRetorno.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xRetorno.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xRetorno.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xRetorno.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }

            }
            else
            {
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Fills the by-RPS request with the same Prestador fields as the other builders plus the
        /// RPS number, series and type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio loteRps = new ConsultarNfseRpsEnvio();
            /*=================IDENTIFICACAO PRESTADOR ===============*/
            tcIdentificacaoPrestador prestador = loteRps.Prestador = new tcIdentificacaoPrestador();
            prestador.id = nfse.Id.ToString();
            prestador.id = string.Format("R{0}", prestador.id.ToString());
            prestador.Item = nfse.Emi_CPF_CNPJ;

            if (!string.IsNullOrEmpty(nfse.Emi_Inscricao_Municipal))
                prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal.Replace("-", "").Replace(" ", "");
            else
                prestador.InscricaoMunicipal = "0";

            /*=================IDENTIFICACAO RPS ===============*/
            tcIdentificacaoRps identificaoRps = loteRps.IdentificacaoRps = new tcIdentificacaoRps();

            long numrps = 0;
            // A NumeroRPS that is not a valid long, such as one with letters, is sent as "0"; a
            // parsed value loses leading zeros, so "00123" becomes "123".
            numrps = long.TryParse(nfse.NumeroRPS, out numrps) ? numrps : 0;

            identificaoRps.Numero = numrps.ToString();
            identificaoRps.Serie = nfse.SerieRPS;
            // TipoRPS must convert to a value in -128 to 127, or Convert.ToSByte throws.
            identificaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return loteRps;
        }
        #endregion ...........................................................................

        #region   Consultar LOTE RPS ...................................................          
        /// <summary>
        /// Lot-contents query over the same path; note 15 of company 3 gives
        /// consulta_lote_rps15_3.xml. Its reply goes to the lot-status parser.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            Serializacao.servico_nfse.ConsultarLoteRpsEnvio loteRps = Gera_LoteRPS(nfse);

            string nomeArquivoXML_envioLoteRPS = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path_envioLoteRPS = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivoXML_envioLoteRPS;

            //Serializa objeto
            XmlSerializer x = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));

            //Gera arquivo nao assinado
            Stream outStream = new FileStream(path_envioLoteRPS, FileMode.Create);
            StreamWriter stwriter = new StreamWriter(outStream, Encoding.UTF8);
            x.Serialize(outStream, loteRps);
            outStream.Close();

            //Se gerado arquivo nao assinado faz processo de assinatura
            if (File.Exists(path_envioLoteRPS))
            {
                XmlDocument xdoc = new XmlDocument();
                xdoc.PreserveWhitespace = false;
                xdoc.Load(path_envioLoteRPS);
                List<string> ns = new List<string> { "Prestador" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_consultar_lote_rps, null);
                xdoc = assinar.Assinar(xdoc, ns, "id");
                // Unlike the other two queries, the character replacement here runs after signing.
                TextoHelper.SubstituiCaracteresHTML(xdoc.ChildNodes[1].ChildNodes);
                xdoc.Save(path_envioLoteRPS);
                Transmissao envio = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = envio.ConsultarLoteRPSEnvio(xdoc);

                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(path_envioLoteRPS);
            }
        }

        /// <summary>
        /// Sets the same Prestador fields as Gera_SituacaoLote, with the protocol number assigned
        /// last.
        /// </summary>
        private Serializacao.servico_nfse.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarLoteRpsEnvio loteRps = new Serializacao.servico_nfse.ConsultarLoteRpsEnvio();
            /*=================IDENTIFICACAO PRESTADOR ===============*/
            tcIdentificacaoPrestador prestador = loteRps.Prestador = new tcIdentificacaoPrestador();
            prestador.id = nfse.Id.ToString();
            prestador.id = string.Format("R{0}", prestador.id.ToString());
            prestador.Item = nfse.Emi_CPF_CNPJ;

            if (!string.IsNullOrEmpty(nfse.Emi_Inscricao_Municipal))
                prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal.Replace("-", "").Replace(" ", "");
            else
                prestador.InscricaoMunicipal = "0";

            loteRps.Protocolo = nfse.NumeroProtocolo;
            return loteRps;
        }
        #endregion ...........................................................  
    }
}
