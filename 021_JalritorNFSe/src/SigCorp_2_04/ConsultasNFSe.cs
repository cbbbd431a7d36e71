/*
 * Queries the city service for a batch by its protocol and for the invoice of an RPS. Each query
 * serializes its request to a work file in the query folder, reloads and cleans that file, and
 * sends the in-memory document with the client certificate through Transmissao. Replies arrive in
 * a SOAP envelope whose result element carries the answer document as text, and that text is
 * unwrapped before anything is read. The batch reply sets the entity's status, and statuses 4 and
 * 5 and a few error codes start a further invoice-by-RPS query through ConsultaNFSe on the same
 * entity. Consultar_SituacaoLote has no request of its own and reuses the batch query, and work
 * files are deleted only after their reply has been processed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;

namespace Jalritor.NFS_e.SigCorp_2_04
{
    /// <summary>
    /// Queries a batch by protocol and a service receipt by number, series and type, writing each
    /// request to a work file before sending it with the client certificate.
    /// </summary>
    /// <summary>
    /// Queries of the SigCorp 2.04 service (the factory's class), built and read like the other
    /// ABRASF 2.04 providers': the batch's invoices (also asked for the batch status, as the
    /// service has no status method) and the invoice of an RPS, sent through this provider's
    /// Transmissao.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// Passes the service settings to the base class, and the queries build their Transmissao
        /// from the base's _servicoNfse.
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            Serializacao.servico_nfse.ConsultarLoteRpsEnvio docXMLEnvio = Gera_LoteRPS(nfse);

            // Note 15 of company 3 gives consulta_lote_rps15_3.xml, with no underscore before the
            // note number, and an existing file of the same name is overwritten.
            string nomeArquivo = String.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(Serializacao.servico_nfse.ConsultarLoteRpsEnvio));
            System.IO.Stream xmlStream = new System.IO.FileStream(path, System.IO.FileMode.Create);
            System.IO.StreamWriter xmlStreamWriter = new System.IO.StreamWriter(xmlStream, Encoding.UTF8);

            // Serializes straight into the file stream, which is closed before the file is
            // reloaded so the content is on disk.
            xmlSerializer.Serialize(xmlStream, docXMLEnvio);
            xmlStream.Close();

            if (System.IO.File.Exists(path))
            {

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(path);

                // Removes only a declaration written exactly as <?xml version="1.0"?>; a
                // declaration in any other form stays in the text.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                // Replaces characters in the request's text nodes, and the document is saved
                // afterwards so the work file matches what is sent.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(path);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Sends the in-memory document, not the saved file.
                string xmlRetorno = transmissao.ConsultarLoteRPSEnvio(xmlDoc);
                             
                //Processa Retorno
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                //funcionou, então apaga o arquivo
                System.IO.File.Delete(path);
            }
        }

        /// <summary>
        /// Faz o tratamento do Retorno(XML), para processar os resultados da consulta do Status do Lote.
        /// </summary>
        /// <param name="xmlRetorno">XML de retorno</param>
        /// <param name="nfse">Entidade com a nota fiscal</param>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The reply is cleaned before parsing, because LoadXml throws on malformed text.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            // The service answers in a SOAP envelope whose ConsultarLoteRpsResult holds the answer document as text.
            XmlDocument envelope = new XmlDocument();
            envelope.LoadXml(xmlRetorno);
            // If there is no ConsultarLoteRpsResult element, the whole reply is read as the answer
            // document.
            if (envelope.GetElementsByTagName("ConsultarLoteRpsResult").Count > 0)
                xmlRetorno = envelope.GetElementsByTagName("ConsultarLoteRpsResult")[0].InnerText;

            XmlDocument xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno.ToString());

            // Only the first Situacao element is read; a value other than 1 to 5 leaves the
            // entity's status and text as they were.
            if (xmlRetornoDoc.GetElementsByTagName("Situacao").Count > 0)
            {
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
                        // A processed batch goes on to the invoice-by-RPS query, which receives
                        // the same entity, so the fields set here can be changed by that query.
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // A cancelled invoice (status 5) is also recorded as
                        // Processado_Com_Sucesso, differing only in its text, and the invoice is
                        // queried as well.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            #region Erros

            // Error text is appended after any status text with no separator for the first error,
            // e.g. status 3 plus one error gives "3 – Processado com ErroErro:E1 | ...".
            if (xmlRetornoDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                int qtdErros = xmlRetornoDoc.GetElementsByTagName("Codigo").Count;

                // Codigo, Mensagem and Correcao are paired by position, and a missing Correcao at
                // index i leaves it empty.
                for (int i = 0; i < qtdErros; i++)
                {
                    codigo = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlRetornoDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    if (xmlRetornoDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlRetornoDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                #region tratamentos de erros específicos de cada municipio

                // After the loop, codigo holds the last error code only, so only that code is
                // checked here; E92 replaces all accumulated text with the waiting message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // These codes treat the batch as processed and start the invoice query; one code
                // can match at most one of the two checks.
                if (codigo.Equals("E10") || codigo.Equals("E010") || codigo.Equals("E233")) //Aguardando NFSe ser convertida, vamos consultar o RPS.
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
                #endregion
            }
            #endregion

            #region Ajustando Retorno.

            // Each value is read from the first element of that name anywhere in the reply, and a
            // missing tag leaves the entity's value unchanged.
            if (xmlRetornoDoc.GetElementsByTagName("Aliquota").Count > 0)
            {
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

        private Serializacao.servico_nfse.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarLoteRpsEnvio consultarLoteRps = new Serializacao.servico_nfse.ConsultarLoteRpsEnvio();
            consultarLoteRps.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();
            // Issuers with more than 11 characters are sent as Cnpj and all others as Cpf, e.g. 14
            // digits give Cnpj and 11 give Cpf; Count() counts every character, punctuation
            // included.
            consultarLoteRps.Prestador.CpfCnpj = new Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11
                      ? Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ItemChoiceType.Cnpj
                      : Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            long inscMunc = 0;
            // A municipal registration that is not numeric is sent as "0", and leading zeros are
            // dropped, e.g. "00123" becomes "123".
            inscMunc = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunc) ? inscMunc : 0;

            consultarLoteRps.Prestador.InscricaoMunicipal = inscMunc.ToString();
            // The batch is identified by the protocol stored on the entity.
            consultarLoteRps.Protocolo = nfse.NumeroProtocolo;

            return consultarLoteRps;
        }

        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio docXMLEnvio = Gera_NFSePorRPS(nfse);

            // Note 15 of company 3 gives consulta_nfse_por_rps_15_3.xml, and an existing file of
            // the same name is overwritten.
            string nomeArquivo = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio));
            System.IO.Stream xmlStream = new System.IO.FileStream(path, System.IO.FileMode.Create);
            System.IO.StreamWriter xmlStreamWriter = new System.IO.StreamWriter(xmlStream, Encoding.UTF8);

            xmlSerializer.Serialize(xmlStream, docXMLEnvio);
            xmlStream.Close();

            if (System.IO.File.Exists(path))
            {

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(path);

                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(path);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Sends the cleaned in-memory document and returns the raw reply text for
                // processing below.
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);

                //Processa Retorno
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                //funcionou, então apaga o arquivo
                System.IO.File.Delete(path);
            }
        }

        /// <summary>
        /// Faz o tratamento do Retorno(XML), para processar os resultados da consulta NFSe por RPS.
        /// </summary>
        /// <param name="xmlRetorno">XML de retorno</param>
        /// <param name="nfse">Entidade com a nota fiscal</param>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            // The service answers in a SOAP envelope whose ConsultarNfsePorRpsResult holds the answer document as text.
            XmlDocument envelope = new XmlDocument();
            envelope.LoadXml(xmlRetorno);
            // If there is no ConsultarNfsePorRpsResult element, the whole reply is read as the
            // answer document.
            if (envelope.GetElementsByTagName("ConsultarNfsePorRpsResult").Count > 0)
                xmlRetorno = envelope.GetElementsByTagName("ConsultarNfsePorRpsResult")[0].InnerText;

            XmlDocument xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno.ToString());

            // Starts from an error status with empty text, so a reply without InfNfse leaves the
            // entity in that state when the exception below is thrown.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlRetornoDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfse = UtilNfse.XMLHelper.FindNode(((XmlNode)xmlRetornoDoc).ChildNodes, "InfNfse");

                if (infNfse != null)
                {
                    XmlNode identificacaoTomador = UtilNfse.XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");

                    if (identificacaoTomador != null)
                    {
                        XmlNode cpfCnpj = UtilNfse.XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");

                        if (cpfCnpj != null)
                        {
                            string cpfCnpjRetorno = string.Empty;

                            XmlNode cpf = UtilNfse.XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    cpfCnpjRetorno = cpf.InnerText;
                            }

                            // When both Cpf and Cnpj have text, Cnpj wins because it is read last.
                            XmlNode cnpj = UtilNfse.XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpjRetorno = cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpjRetorno))
                            {
                                // A taker that differs from the entity's Cli_CPF_CNPJ, compared as
                                // exact strings, means the RPS number belongs to another invoice,
                                // and the query stops with an exception.
                                if (!cpfCnpjRetorno.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException("Número de RPS: " + nfse.NumeroNota + ", Série: " + nfse.SerieRPS + " já utilizado. Verifique a configuração de numeração da nota!");
                            }
                        }
                    }

                    string numeroNota = UtilNfse.XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;

                    if (!string.IsNullOrEmpty(numeroNota))
                        nfse.NumeroNFSe = numeroNota;
                }
                // Success is set whenever InfNfse exists by tag name, even if FindNode did not
                // locate it and the number was not read.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The full unwrapped answer is kept on the entity, not just the Nfse element.
                nfse.RetornoXML = xmlRetorno;
                if (xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;
                if (xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string valorOutrasInformacoes = xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // OutrasInformacoes is appended only if the text is not already contained, so
                    // repeated queries do not duplicate it; MensagemAdicional must not be null
                    // here.
                    if (!nfse.MensagemAdicional.Contains(valorOutrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", valorOutrasInformacoes);

                    nfse.OutrasInformacoes = valorOutrasInformacoes;

                    nfse.LinkNfse = valorOutrasInformacoes;
                }

                // The distribution file is named after NumeroNFSe, which may have just been set
                // from the reply.
                string arquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string pathDestino = path_Arquivos.NFSe_Distribuicao + @"\" + arquivo;

                string VAL_XML_EXTRAIDO = string.Empty;
                if (xmlRetornoDoc.GetElementsByTagName("Nfse").Count > 0)
                    VAL_XML_EXTRAIDO = xmlRetornoDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(VAL_XML_EXTRAIDO))
                {
                    // From here on, xmlRetornoDoc holds only the Nfse element, so the values below
                    // are read from that element alone.
                    xmlRetornoDoc.LoadXml(VAL_XML_EXTRAIDO);
                    xmlRetornoDoc.Save(pathDestino);
                }

                #region Ajustando Retorno.

                if (xmlRetornoDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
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
            else
            {
                // A reply without InfNfse is an error, and the work file is not deleted because
                // the caller stops here.
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): " + nfse.NumeroNota + ", Série: " + nfse.SerieRPS + ". Contate o Suporte!");
            }
        }

        private Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio consultarNFSe = new Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio();
            consultarNFSe.Prestador = new Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.tcIdentificacaoPrestador();
            consultarNFSe.Prestador.CpfCnpj = new Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11
                      ? Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ItemChoiceType.Cnpj
                      : Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            consultarNFSe.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            consultarNFSe.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps();

            // An RPS number that is not numeric is sent as "0", and leading zeros are dropped.
            long numRPS = 0;            
            numRPS = long.TryParse(nfse.NumeroRPS, out numRPS) ? numRPS : 0;

            consultarNFSe.IdentificacaoRps.Numero = numRPS.ToString();
            consultarNFSe.IdentificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws if TipoRPS does not fit a signed byte (-128 to 127).
            consultarNFSe.IdentificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultarNFSe;
        }

        /// <summary>
        /// Runs the batch query in full, including any nested invoice query and the deletion of its
        /// work file.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //O webservice não tem método pra consultar situação de lote, então tem que passar pelo métdo de consultar
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
