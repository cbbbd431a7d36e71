/*
 * Queries a municipal NFS-e web service that uses the ABRASF 2.04 layout, both for the state of a
 * submitted RPS batch and for the NFS-e issued from one RPS, and writes the outcome back onto the
 * CAD_NFSe passed in. Each query builds a request object from the note and serializes it to a
 * temporary XML file under path_Arquivos.NFSe_Consulta. It then patches the text, sends it through
 * Transmissao, hands the reply to the matching ProcessaRetorno method and deletes the file.
 * Replies are read by tag name anywhere in the document, and nfse.Situacao, nfse.SituacaoInfo and
 * the returned values are the state these steps share. The by-RPS request is signed on its Pedido
 * element; the batch request is sent unsigned.
 */
using System;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;
using Evvavex.Serialization;
using Jalritor.NFS_e.IssNet_2_04.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System.Collections.Generic;

namespace Jalritor.NFS_e.IssNet_2_04
{
    #region Consultas NFSe

    /// <summary>
    /// The SIS_ServicoNFSe given to the constructor goes to the base class, and its _servicoNfse is
    /// handed to every Transmissao created here to supply the endpoint URLs.
    /// </summary>
    class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        /// <summary>
        /// The temp file is named from NumeroNota and CodEmpresas, so two queries for the same note
        /// and company share one path, and FileMode.Create truncates any earlier file. The file is
        /// deleted only after processing returns, so an exception from transmission or processing
        /// leaves it on disk.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio consultarLoteRpsEnvio = Gera_LoteRPS(nfse);
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoArquivo = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            XmlSerializer x = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream s = new FileStream(caminhoArquivo, FileMode.Create);
            StreamWriter sw = new StreamWriter(s, System.Text.Encoding.UTF8);
            // Serializing straight to the stream with XmlSerializer writes an XML declaration and
            // the xsi/xsd namespace attributes, which the block below strips by plain text
            // replacement.
            x.Serialize(s, consultarLoteRpsEnvio);
            s.Close();

            if (File.Exists(caminhoArquivo))
            {
                var xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(caminhoArquivo);

                // Each Replace matches exact text. The xsi pattern ends with a space, so it
                // removes that attribute only where a space follows it.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", string.Empty);

                // The character substitution runs on the children of the second top-level node
                // before saving, so the saved file and the sent document hold the same text.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                
                xmlDoc.Save(caminhoArquivo);

                // Unlike the by-RPS query, this request is transmitted without a signature.
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarLoteRPSEnvio(xmlDoc);

                // Processing may start further ConsultaNFSe queries, and they finish before the
                // temp file is deleted.
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(caminhoArquivo);
            }

        }
        
        /// <summary>
        /// Reads the batch state from the first Situacao element and then the error list. Either
        /// part can change nfse, and the error list runs second, so it has the last word.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRetornoDoc = new System.Xml.XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno);

            // Situacao values outside 1 to 5 leave nfse untouched. Value 5 sets the same success
            // state as 4, and only the text differs.
            if (xmlRetornoDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                //1 = Não Recebido
                //2 = Não Processado
                //3 = Processado com Erro
                //4 = Processado com Sucesso

                string situacao = xmlRetornoDoc.GetElementsByTagName("Situacao")[0].InnerText;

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

                        // Once the batch reports success, a follow-up ConsultaNFSe query by RPS is
                        // run on the same nfse.
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;

                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        ConsultaNFSe consultaCancelado = new ConsultaNFSe();
                        consultaCancelado.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                }
            }
            // This check also runs when Situacao was handled above. An error list overrides the
            // state set there, and its lines are appended to whatever SituacaoInfo already holds.
            if (xmlRetornoDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

                string codigoErro = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;
                // Mensagem is read at the same index as Codigo, which assumes the lists line up.
                // Correcao is read from the same message element as Codigo, when present.
                for (int i = 0, j = xmlRetornoDoc.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    // Each pass adds one line "Erro:X | Mensagem:Y | Correção:Z". With codes E1
                    // and E2, SituacaoInfo gains two lines separated by NewLine, and codigoErro
                    // ends as E2.
                    codigoErro = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    Mensagem = xmlRetornoDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;
                    // Correcao is looked up as a child of the same parent as this Codigo, and a
                    // missing one gives an empty field.
                    XmlNode correcaoNode = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (correcaoNode != null)
                        Correcao = correcaoNode.InnerText;
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErro, Mensagem, Correcao);
                }
                // Only the last code read is checked. E92 or E178 replaces all the collected
                // messages with the awaiting text and sets Aguardando.
                if (codigoErro.Equals("E92") || codigoErro.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))//NF Substituida
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    //Reason: If the error code is E10, the response is also Successful! The information that the note has been replaced must be recorded.
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
            {
                // Reached only without an error list. If the state is Processado_Com_Erro, whether
                // from Situacao 3 above or carried in on nfse, a ConsultaNFSe query is run with
                // the batch service type.
                ConsultaNFSe consulta = new ConsultaNFSe();
                consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
            }
        }
        
        /// <summary>
        /// Identifies the provider by document and Inscricao Municipal, and identifies the batch by
        /// the protocol stored in nfse.NumeroProtocolo.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio consultarLoteRpsEnvio = new ConsultarLoteRpsEnvio();
            var Prestador = consultarLoteRpsEnvio.Prestador = new tcIdentificacaoPessoaEmpresa();
            // The choice goes by string length: a 14-character document becomes Cnpj and an
            // 11-character one becomes Cpf. Every character counts, punctuation included.
            var CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            Prestador.CpfCnpj = CpfCnpj;
            Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            consultarLoteRpsEnvio.Protocolo = nfse.NumeroProtocolo;
            
            return consultarLoteRpsEnvio;
        }

        /// <summary>
        /// Builds the request, rewraps its content in a Pedido element, signs it and saves it. It
        /// then sends it and lets ProcessaRetorno_NFSePorRPS update nfse, deleting the temp file
        /// only after processing returns.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio consultarNFSe = Gera_NFSePorRPS(nfse);
            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoArquivo = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            XmlSerializer x = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream s = new FileStream(caminhoArquivo, FileMode.Create);
            StreamWriter sw = new StreamWriter(s, System.Text.Encoding.UTF8);
            x.Serialize(s, consultarNFSe);
            s.Close();

            string xmlToSend = string.Empty;
            if (File.Exists(caminhoArquivo))
            {
                var xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(caminhoArquivo);

                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", string.Empty);

                //Precauçãozinha, pois estava aparecendo a tag xmlns novamente.
                xmlToSend = StringEntreString(xmlDoc.InnerXml.ToString(), "<ConsultarNfseRpsEnvio xmlns=\"http://www.abrasf.org.br/nfse.xsd\">", "</ConsultarNfseRpsEnvio>");
                // StringEntreString keeps only the text between the root's opening and closing
                // tags. The inserts then add "<Pedido>" at the start and its closing tag ahead of
                // the string's last character, wrap the result in the root tags the same way, and
                // replace the document with it.
                xmlToSend = xmlToSend.Insert(0, "<Pedido>");
                xmlToSend = xmlToSend.Insert(xmlToSend.Length - 1, "</Pedido>");
                
                xmlToSend = xmlToSend.Insert(0, "<ConsultarNfseRpsEnvio xmlns=\"http://www.abrasf.org.br/nfse.xsd\">");
                xmlToSend = xmlToSend.Insert(xmlToSend.Length - 1, "</ConsultarNfseRpsEnvio>");
                xmlDoc.InnerXml = xmlToSend;

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes); 


                // "Pedido" is the tag name handed to AssinarNFSe.Assinar, which is built with the
                // Servico_enviar_lote_rps service type.
                List<string> tagIDsToSign = new List<string>() { "Pedido"};
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = assinar.Assinar(xmlDoc, tagIDsToSign, string.Empty);
                // The document is saved after signing, so the file matches what is transmitted.
                xmlDoc.Save(caminhoArquivo);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);

                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                File.Delete(caminhoArquivo);
            }
        }
        /// <summary>
        /// Returns the text between the first StrInicio and the first StrFinal. For Str
        /// "x&lt;b&gt;hi&lt;/b&gt;", start "&lt;b&gt;" and end "&lt;/b&gt;": SPosIN = 1+3 = 4,
        /// SPosFN = 6+4 = 10, SLth = 10-4-4 = 2, giving "hi". It returns "" when the end is not
        /// after the start or nothing lies between them.
        /// </summary>
        private string StringEntreString(string Str, string StrInicio, string StrFinal)
        {
            int SPosIN = Str.IndexOf(StrInicio); int SPosFN = Str.IndexOf(StrFinal);
            if (SPosIN > 0) SPosIN = SPosIN + StrInicio.Length;
            if (SPosFN > 0) SPosFN = SPosFN + StrFinal.Length;
            int SLth = SPosFN - SPosIN - StrFinal.Length;
            if ((SPosFN > SPosIN) & (SLth > 0)) return Str.Substring(SPosIN, SLth); else return "";
        }

        /// <summary>
        /// First presets an error state with empty text, so any path that doesn't override it ends
        /// in error. An InfNfse element means success, a Codigo element means an error list, and
        /// neither throws.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlRetornoDoc = new System.Xml.XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlRetornoDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfse = XMLHelper.FindNode(xmlRetornoDoc.ChildNodes, "InfNfse");

                if (infNfse != null)
                {
                    //Validação Macaé(Similar/ISS.Net), cpf/cnpj do tomador ja possui uma nota com Serie/Número passado.
                    XmlNode identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    // When the returned note's tomador document differs from nfse.Cli_CPF_CNPJ,
                    // the RPS number and series belong to another note, and the exception stops
                    // processing before success is set. Cnpj is read after Cpf, so it wins when
                    // both are non-empty. A missing or empty document skips the check.
                    if (identificacaoTomador != null)
                    {
                        XmlNode node = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (node != null)
                        {
                            string cpfCnpjAux = string.Empty;
                            XmlNode cpf = XMLHelper.FindNode(node.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    cpfCnpjAux = cpf.InnerText;
                            }
                            XmlNode cnpj = XMLHelper.FindNode(node.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpjAux = cnpj.InnerText;
                            }
                            if (!string.IsNullOrEmpty(cpfCnpjAux))
                            {
                                if (!cpfCnpjAux.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }                            
                        }
                    }
                   


                    // nfse.NumeroNFSe is overwritten only by a non-empty number.
                    string numeroNFSe = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;
                }  

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // RetornoXML keeps the whole cleaned response, captured before the document is cut
                // down to the Nfse element below.
                nfse.RetornoXML = xmlRetorno;

                //Baixa XML da NFS-e
                #region Baixa XML da NFS-e
                if (xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outrasInformacoes = xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The text is appended to MensagemAdicional with a leading space only if it
                    // isn't already contained there, so repeated queries don't duplicate it. The
                    // same text also goes to OutrasInformacoes and LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);
                    nfse.OutrasInformacoes = outrasInformacoes;
                    nfse.LinkNfse = outrasInformacoes;
                }
                // The file name uses NumeroNFSe as updated above, so a reply without a number
                // reuses the value already on nfse.
                string nomeArquivoNFSe = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string caminhoArquivoNFSe = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivoNFSe;

                string xmlNFSe = string.Empty;
                if (xmlRetornoDoc.GetElementsByTagName("Nfse").Count > 0)
                    xmlNFSe = xmlRetornoDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNFSe))
                {
                    // Reloading replaces the response document with only the first Nfse element,
                    // so the tax lookups below search inside it. When there is no Nfse element,
                    // they search the full response.
                    xmlRetornoDoc.LoadXml(xmlNFSe);
                    xmlRetornoDoc.Save(caminhoArquivoNFSe);
                }

                //Impostos
                if (xmlRetornoDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Each tax value comes from the first matching tag only, and it stays
                    // unchanged when the tag is absent.
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                }
                if (xmlRetornoDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }
                if (xmlRetornoDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }
                if (xmlRetornoDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
                #endregion
            }
            else if (xmlRetornoDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                // SituacaoInfo was cleared at the start, so the error lines begin fresh here. The
                // state stays Processado_Com_Erro unless the last code matches one of the cases
                // below.
                string codigoErro = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                for (int i = 0, j = xmlRetornoDoc.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    codigoErro = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    Mensagem = xmlRetornoDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;

                    XmlNode correcaoNode = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (correcaoNode != null)
                        Correcao = correcaoNode.InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErro, Mensagem, Correcao);
                }

                if (codigoErro.Equals("E92") || codigoErro.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                    }
                // Unlike the batch path, a replaced note here only marks success and starts no
                // follow-up query.
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))//NF Substituida
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                }
            }
            else
            {
                // With neither InfNfse nor Codigo in the reply, the exception leaves nfse in the
                // error state with empty text.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Identifies the provider the same way as Gera_LoteRPS and adds the RPS number, series and
        /// type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio cons = new ConsultarNfseRpsEnvio();
            
            tcIdentificacaoPessoaEmpresa prestador = cons.Prestador = new tcIdentificacaoPessoaEmpresa();
            tcCpfCnpj CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            prestador.CpfCnpj = CpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            tcIdentificacaoRps rps = cons.IdentificacaoRps = new tcIdentificacaoRps();
            long num = 0;
            // A non-numeric NumeroRPS becomes 0 and leading zeros are dropped: "00123" is sent as
            // "123" and "12A" as "0".
            num = long.TryParse(nfse.NumeroRPS, out num) ? num : 0;
            rps.Numero = num.ToString();//Numero do Rps.
            rps.Serie = nfse.SerieRPS;
            // TipoRPS must convert to a signed byte, or Convert.ToSByte throws.
            rps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return cons;
        }

        /// <summary>
        /// Checking the batch state is the same request as the batch query, so it delegates to it.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
    #endregion
}
