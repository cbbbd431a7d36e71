/*
 * Builds, sends and reads three status queries for one service invoice: lot status by protocol,
 * invoice by RPS identification, and lot by protocol. Each query method takes the same path: a
 * Gera_ method fills a serializable request from the CAD_NFSe record, the request is written to a
 * file in the query folder, reloaded, passed through a character-replacement helper, saved again,
 * sent through Transmissao, and the response is parsed by a ProcessaRetorno_ method before the
 * file is deleted. Results go back to the caller only through changes to the passed CAD_NFSe, such
 * as Situacao, SituacaoInfo, NumeroNFSe and the returned tax values. The lot-status and lot
 * queries share one parser, which can start a further ConsultaNFSe query by RPS or by lot.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Xml;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.NotaCarioca_1_0
{
    internal class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// The service configuration goes to the base class, which exposes it as the _servicoNfse
        /// used below to build each Transmissao.
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }              

        /// <summary>
        /// Asks for a lot's processing status by the protocol stored in nfse and updates nfse from
        /// the answer, possibly starting a follow-up query by RPS or by lot.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse,
                                                      System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, 
                                                      Path_Arquivos path_Arquivos)
        {            
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarSituacaoLoteRpsEnvio consultarSituacaoLoteRpsEnvio = Gera_SituacaoLote(nfse);
            // Example: NumeroNota 15 and CodEmpresas 2 give consulta_situacao_lote_15_2.xml, so
            // concurrent queries for different notes or companies use different files.
            string xml = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string xmlFullPath = path_Arquivos.NFSe_Consulta + @"\" + xml;

            System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarSituacaoLoteRpsEnvio));
            // FileMode.Create overwrites a file left over from an earlier query with the same
            // name.
            System.IO.Stream writer = new System.IO.FileStream(xmlFullPath, System.IO.FileMode.Create);
            System.IO.StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);
            // Serialization writes straight to the FileStream, and closing it on the next line
            // flushes the file before it is read back.
            x.Serialize(writer, consultarSituacaoLoteRpsEnvio);
            writer.Close();

            if (System.IO.File.Exists(xmlFullPath))
            {
                //Load XML to consult
                XmlDocument xmlDoc = new XmlDocument();
                // With whitespace not preserved, the serializer's indentation is dropped on load,
                // so the InnerXml that Transmissao sends carries no whitespace nodes.
                xmlDoc.PreserveWhitespace = false;
                // The helper call after this receives the children of ChildNodes[1], which is the
                // root element when child 0 is the XML declaration the serializer writes.
                xmlDoc.Load(xmlFullPath);

                //Substitui caracteres HTML
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // Saving after the replacement keeps the file on disk the same as the document
                // that is sent; if sending or parsing throws, the delete below is skipped and the
                // file remains.
                xmlDoc.Save(xmlFullPath);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarSituacaoLoteRpsEnvio(xmlDoc);
                // The response is parsed before the request file is deleted, so an exception
                // during parsing leaves the request file in place.
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);
                System.IO.File.Delete(xmlFullPath);
            }
                        
        }
        /// <summary>
        /// Shared parser for lot-status and lot responses. A Situacao element sets the status, one
        /// or more Codigo elements become error text, and success, the error codes E10/E010, or an
        /// error status with no codes each start a further query that also writes into nfse.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno,
                                                  CAD_NFSe nfse,
                                                  System.Security.Cryptography.X509Certificates.X509Certificate2 certificado,
                                                  Path_Arquivos path_Arquivos)
        {
            //retorno do webservice
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlResultado = new XmlDocument();
            xmlResultado.LoadXml(xmlRetorno);

            //salva situacao da consulta
            if (xmlResultado.GetElementsByTagName("Situacao").Count > 0)
            {
                // Only the first Situacao element is read; a value outside 1 to 5 leaves Situacao
                // and SituacaoInfo as they were.
                string codSituacao = xmlResultado.GetElementsByTagName("Situacao")[0].InnerText;
                switch (codSituacao)
                {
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
                        nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;

                        // Once the lot is processed, the invoice is fetched by RPS so that its
                        // number and values are written into the same nfse object.
                        ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                        consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);                        
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // A cancelled invoice (code 5) is stored as Processado_Com_Sucesso and
                        // fetched by RPS like code 4; only SituacaoInfo tells them apart.
                        nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;
                        ConsultaNFSe consultaNFSe2 = new ConsultaNFSe();
                        consultaNFSe2.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            
            if (xmlResultado.GetElementsByTagName("Codigo").Count > 0)
            {
                string codErro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                // Example: two Codigo elements give two lines in SituacaoInfo, joined by a newline
                // and appended after any text the status switch above left there.
                int totalErros = xmlResultado.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < totalErros; i++)
                {
                    // Codigo and Mensagem are paired by position across the whole response, so the
                    // i-th Mensagem is taken to belong to the i-th Codigo.
                    codErro = xmlResultado.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlResultado.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // Correction text is read only when the error's own message element carries a
                    // Correcao element; errors without one keep an empty correction.
                    XmlElement erroNode = xmlResultado.GetElementsByTagName("Codigo")[i].ParentNode as XmlElement;
                    // The Correcao lookup is limited to the Codigo's parent element, so a
                    // correction from another error is never picked up.
                    if (erroNode != null && erroNode.GetElementsByTagName("Correcao").Count > 0)
                        correcao = erroNode.GetElementsByTagName("Correcao")[0].InnerText;

                    // SituacaoInfo is not cleared before the loop; the first error is appended
                    // directly to the existing text and later errors each start on a new line.
                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codErro, mensagem, correcao);
                }

                // After the loop codErro holds the last code read, so only the last error decides
                // the two special cases below.
                if (codErro.Equals("E92"))
                {
                    // E92 replaces all the error text gathered above with a waiting status,
                    // because the RPS was accepted and is still being converted.
                    nfse.Situacao = Entidade.TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }               

                // Both spellings of the code are treated as already processed, so the invoice is
                // fetched by RPS as in status 4.
                if(codErro.Equals("E10")|| codErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = Entidade.TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            //Consultar número de lote se obtiver erro!
            else
            {
                // Reached only when the response has no Codigo elements; an error status, whether
                // set by code 3 above or left from before, leads to a full lot query.
                if (nfse.Situacao == Entidade.TipoSituacaoNFSe.Processado_Com_Erro)
                {
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }
        /// <summary>
        /// Builds the lot-status request from the provider's CNPJ, municipal registration and the
        /// protocol number returned when the lot was sent.
        /// </summary>
        private Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarSituacaoLoteRpsEnvio xml = new Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarSituacaoLoteRpsEnvio();
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoPrestador prestador = new Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoPrestador();
            xml.Prestador = prestador;
            xml.Protocolo = nfse.NumeroProtocolo;
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscMunicipal = 0;
            // A registration that does not parse as a number is sent as 0; leading zeros are
            // dropped, so "00123" goes out as "123".
            inscMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunicipal) ? inscMunicipal : 0;
            prestador.InscricaoMunicipal = inscMunicipal.ToString();
            return xml;
        }


        /// <summary>
        /// Asks for the issued invoice by RPS number, series and type. The pipeline is the same as
        /// the lot-status query, but the parser gets no certificate and starts no further query.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, 
                                                    System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, 
                                                    Path_Arquivos path_Arquivos)
        {
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarNfseRpsEnvio consultarNfseRpsEnvio = Gera_NFSePorRPS(nfse);
            string xml = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string xmlFullPath = path_Arquivos.NFSe_Consulta + @"\" + xml;

            System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarNfseRpsEnvio));
            System.IO.Stream writer = new System.IO.FileStream(xmlFullPath, System.IO.FileMode.Create);
            System.IO.StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);
            x.Serialize(writer, consultarNfseRpsEnvio);
            writer.Close();

            if (System.IO.File.Exists(xmlFullPath))
            {
                //Load XML to consult
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(xmlFullPath);

                //Substitui caracteres HTML
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(xmlFullPath);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
                System.IO.File.Delete(xmlFullPath);
            }
        }
        /// <summary>
        /// Reads an invoice-by-RPS response into nfse. If the response has no InfNfse it throws; if
        /// the recipient's CPF/CNPJ differs from nfse's it throws; otherwise it marks success,
        /// copies the number, verification code, other information and tax values, and writes the
        /// Nfse element to the distribution folder.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno,
                                                CAD_NFSe nfse,
                                                Path_Arquivos path_Arquivos)
        {
            //retorno do webservice
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlResultado = new XmlDocument();
            xmlResultado.LoadXml(xmlRetorno);

            // The status starts as an error with empty text, so an exception thrown below leaves
            // nfse marked as failed.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlResultado.GetElementsByTagName("InfNfse").Count > 0)
            {
                // The element count above only checks that InfNfse exists; FindNode returns the
                // node that the checks below work on.
                System.Xml.XmlNode infNfseNode = UtilNfse.XMLHelper.FindNode(xmlResultado.ChildNodes, "InfNfse");
                if (infNfseNode != null)
                {
                    //Verifica cliente
                    System.Xml.XmlNode identificacaoTomNode = UtilNfse.XMLHelper.FindNode(infNfseNode.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomNode != null)
                    {
                        System.Xml.XmlNode cpfCnpjNode = UtilNfse.XMLHelper.FindNode(identificacaoTomNode.ChildNodes, "CpfCnpj");
                        if (cpfCnpjNode != null)
                        {
                            string cpfCnpjNFSe = string.Empty;

                            //CPF
                            System.Xml.XmlNode cpfNode = UtilNfse.XMLHelper.FindNode(cpfCnpjNode.ChildNodes, "Cpf");
                            if (cpfNode != null)
                            {
                                if (!string.IsNullOrEmpty(cpfNode.InnerText))
                                    cpfCnpjNFSe = cpfNode.InnerText;
                            }
                            //CNPJ
                            System.Xml.XmlNode cnpjNode = UtilNfse.XMLHelper.FindNode(cpfCnpjNode.ChildNodes, "Cnpj");
                            // Cnpj is read after Cpf, so when both are filled the CNPJ is the
                            // value compared.
                            if (cnpjNode != null)
                            {
                                if (!string.IsNullOrEmpty(cnpjNode.InnerText))
                                    cpfCnpjNFSe = cnpjNode.InnerText;
                            }

                            // A recipient without CPF or CNPJ skips the check, since there is
                            // nothing to compare.
                            if (!string.IsNullOrEmpty(cpfCnpjNFSe))
                            {
                                // A different recipient means this RPS number and series already
                                // belong to another invoice, so processing stops with an
                                // exception.
                                if (!cpfCnpjNFSe.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    //Pega o número da NFSe
                    string nNFSe = UtilNfse.XMLHelper.FindNode(infNfseNode.ChildNodes, "Numero").InnerText;
                    // An empty Numero keeps the NumeroNFSe that nfse already had.
                    if (!string.IsNullOrEmpty(nNFSe))
                        nfse.NumeroNFSe = nNFSe;
                }

                // Success is set whenever the response contains InfNfse, even if FindNode did not
                // return it.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                nfse.RetornoXML = xmlRetorno;

                if (xmlResultado.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlResultado.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlResultado.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    // Only the first OutrasInformacoes element is used; the same text is also
                    // stored as LinkNfse.
                    string sOutrasInformações = xmlResultado.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    //Otimiza a inclusão da mensagem adicional: Nota Carioca RJ.
                    if (!nfse.MensagemAdicional.Contains(sOutrasInformações))
                        nfse.MensagemAdicional += string.Format(" {0}", sOutrasInformações);

                    nfse.OutrasInformacoes = sOutrasInformações;
                    nfse.LinkNfse = sOutrasInformações;
                }

                #region Salva XML NFSe
                //Salva XML NFSe                        
                string xml = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // Example: NumeroNFSe 1234 and CodEmpresas 2 give NFSe_1234_2.xml; the number read
                // just above is part of the name.
                string xmlFullPath = path_Arquivos.NFSe_Distribuicao + @"\" + xml;

                string xmlNFSe = string.Empty;
                if (xmlResultado.GetElementsByTagName("Nfse").Count > 0)
                    xmlNFSe = xmlResultado.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNFSe))
                {
                    // Reloading replaces the response with just the Nfse fragment, so the tax
                    // lookups below search only that fragment; with no Nfse element, nothing is
                    // saved and the lookups use the full response.
                    xmlResultado.LoadXml(xmlNFSe);
                    xmlResultado.Save(xmlFullPath);
                }

                #region Dados da NFS-e
                if (xmlResultado.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Each tax value is read from the first element with its tag and converted to
                    // decimal by the helper; a missing tag leaves the existing value in nfse.
                    nfse.Ret_Aliquota = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlResultado.GetElementsByTagName("Aliquota")[0].InnerText);
                }
                if (xmlResultado.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlResultado.GetElementsByTagName("ValorIss")[0].InnerText);
                }
                if (xmlResultado.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlResultado.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }
                if (xmlResultado.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlResultado.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
                #endregion
                #endregion
            }
            else
            {
                // A response without InfNfse is treated as the invoice not being returned at all,
                // whatever else the response contains.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }
        /// <summary>
        /// Builds the invoice-by-RPS request from the provider's identification plus the RPS
        /// number, series and type.
        /// </summary>
        private Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarNfseRpsEnvio xml = new Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarNfseRpsEnvio();
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoPrestador prestador = new Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoPrestador();
            xml.Prestador = prestador;

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscMunicipal = 0;
            inscMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunicipal) ? inscMunicipal : 0;
            prestador.InscricaoMunicipal = inscMunicipal.ToString();

            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoRps identificacaoRps = new Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoRps();
            xml.IdentificacaoRps = identificacaoRps;

            long numRPS = 0;
            // A non-numeric NumeroRPS is sent as "0"; leading zeros are dropped, so "007" is sent
            // as "7".
            numRPS = long.TryParse(nfse.NumeroRPS, out numRPS) ? numRPS : 0;
            identificacaoRps.Numero = numRPS.ToString();

            identificacaoRps.Serie = nfse.SerieRPS;
            // The RPS type must fit a signed byte, from -128 to 127, or Convert.ToSByte throws.
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return xml;
        }


        /// <summary>
        /// Asks for the whole lot by protocol. The file name has no underscore before the note
        /// number (consulta_lote_rps15_2.xml), and the response goes to the same parser as the
        /// lot-status query.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarLoteRpsEnvio consultarLoteRpsEnvio = Gera_LoteRPS(nfse);
            string xml = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string xmlFullPath = path_Arquivos.NFSe_Consulta + @"\" + xml;

            System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarLoteRpsEnvio));
            System.IO.Stream writer = new System.IO.FileStream(xmlFullPath, System.IO.FileMode.Create);
            System.IO.StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);
            x.Serialize(writer, consultarLoteRpsEnvio);
            writer.Close();

            if (System.IO.File.Exists(xmlFullPath))
            {
                //Load XML to consult
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(xmlFullPath);

                //Substitui caracteres HTML
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(xmlFullPath);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarLoteRPSEnvio(xmlDoc);
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);
                System.IO.File.Delete(xmlFullPath);
            }
        }
        /// <summary>
        /// Holds the same provider and protocol data as the lot-status request, only in the request
        /// type for the lot query.
        /// </summary>
        private Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarLoteRpsEnvio xml = new Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.ConsultarLoteRpsEnvio();
            Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoPrestador prestador = new Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse.tcIdentificacaoPrestador();
            xml.Prestador = prestador;
            
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscMunicipal = 0;
            inscMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunicipal) ? inscMunicipal : 0;
            prestador.InscricaoMunicipal = inscMunicipal.ToString();

            xml.Protocolo = nfse.NumeroProtocolo;

            return xml;
        }
    }
}
