/*
 * Queries a municipal NFS-e web service about a submitted RPS batch and about the NFS-e issued
 * from one RPS, and writes the answers onto the CAD_NFSe passed in. Both public queries follow the
 * same pipeline: build the request object, serialize it to a file in the query folder, reload it,
 * strip the XML declaration, replace HTML characters, save, validate against the schemas, send it
 * through Transmissao, then parse the reply. The batch reply parser hands off to the NFS-e-by-RPS
 * parser when the reply already contains an InfNfse. It can also start a further ConsultaNFSe
 * query. Every reply lookup matches the literal qualified name with the "ii" prefix.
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

namespace Jalritor.NFS_e.DBSeller_2_04
{
    /// <summary>
    /// The _servicoNfse field handed to Transmissao is not declared here; it is inherited from
    /// Consultas, and the constructor passes the service configuration to that base.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        /// <summary>
        /// If serialization, validation, transmission or reply processing throws, the exception
        /// propagates and the request file is not deleted.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            Serializacao.servico_nfse.ConsultarLoteRpsEnvio docXMLEnvio = Gera_LoteRPS(nfse);

            // Example: NumeroNota 123 and CodEmpresas 7 give "consulta_lote_rps123_7.xml".
            string nomeArquivo = String.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            // Folder and file are joined with a backslash, so a Windows-style path is built.
            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(Serializacao.servico_nfse.ConsultarLoteRpsEnvio));
            // FileMode.Create truncates a file left by an earlier query for the same note and
            // company.
            System.IO.Stream xmlStream = new System.IO.FileStream(path, System.IO.FileMode.Create);
            System.IO.StreamWriter xmlStreamWriter = new System.IO.StreamWriter(xmlStream, Encoding.UTF8);

            // The declaration string removed below must match the serializer's output character
            // for character; a declaration with other attributes would stay in place.
            xmlSerializer.Serialize(xmlStream, docXMLEnvio);
            xmlStream.Close();

            // When the file is absent nothing is sent and nfse is left unchanged.
            if (System.IO.File.Exists(path))
            {

                XmlDocument xmlDoc = new XmlDocument();
                // Keeps the whitespace as written, so the saved and transmitted text keeps the
                // serializer's layout.
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(path);

                // Assigning InnerXml reparses the document without the declaration, so the string
                // Transmissao later sends through InnerXml carries none.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                // Passes the children of the second top-level node; which node sits at index 1
                // depends on what the reload and the declaration removal left before the root.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // The saved file now holds the adjusted version that is validated and sent.
                xmlDoc.Save(path);

                //Validações antes de enviar para a prefeitura
                //-------------------------------------------------------------------//
                ValidarXML(xmlDoc);
                //-------------------------------------------------------------------//

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The raw reply string is parsed below; the file is deleted only after that
                // parsing returns.
                string xmlRetorno = transmissao.ConsultarLoteRPSEnvio(xmlDoc);
                             
                //Processa Retorno
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                //funcionou, então apaga o arquivo
                System.IO.File.Delete(path);
            }
        }

        /// <summary>
        /// Checks three reply shapes in order: an issued NFS-e, a numeric batch status, then error
        /// codes. A reply with none of them changes nothing.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The reply is cleaned before LoadXml, because any text that does not parse makes
            // LoadXml throw.
            xmlRetorno = Jalritor.NFS_e.UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Delegates to the NFS-e parser, which resets Situacao and fills the note from the
            // same cleaned reply.
            if (xmlDoc.GetElementsByTagName("ii:InfNfse").Count > 0)
            {
                //Se a NFSe existir significa que todas as RPS incluidas neste loto ja forma convertidas em NFS
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
            }
            else if (xmlDoc.GetElementsByTagName("ii:Situacao").Count > 0 && Evvavex.Util.ConversorHelper.Int(xmlDoc.GetElementsByTagName("ii:Situacao")[0].InnerText) > 0)
            {
                // The condition admits any value that converts to a positive integer, but only "1"
                // to "5" match a case; for example "6" leaves nfse untouched.
                string situcacao = xmlDoc.GetElementsByTagName("ii:Situacao")[0].InnerText;

                //1 – Não Recebido
                //2 – Não Processado
                //3 – Processado com Erro
                //➔ 4 – Processado com Sucesso
                switch (situcacao)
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
                        // Only this status and status 5 start the follow-up query that fetches the
                        // NFS-e.
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        //Teve sucesso no envio das RPS, consultar para pegar número e codigo de verificação
                        new ConsultaNFSe().Consultar(nfse, certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    // A cancelled NFS-e is recorded with the same Situacao as success and triggers
                    // the same follow-up query.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        //Teve sucesso no envio das RPS, consultar para pegar número e codigo de verificação
                        new ConsultaNFSe().Consultar(nfse, certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }
            else if (xmlDoc.GetElementsByTagName("ii:Codigo").Count > 0)
            {
                // After the loop, cod holds the last Codigo in document order, so the checks below
                // look only at the final code.
                string cod = string.Empty;
                string msg = string.Empty;
                string corr = string.Empty;

                // Codigo, Mensagem and Correcao are paired by position across the whole document.
                // A reply with fewer Mensagem nodes than Codigo nodes throws here.
                for (int i = xmlDoc.GetElementsByTagName("ii:Codigo").Count, ix = 0; ix < i; ix++)
                {
                    cod = xmlDoc.GetElementsByTagName("ii:Codigo")[ix].InnerText;
                    msg = xmlDoc.GetElementsByTagName("ii:Mensagem")[ix].InnerText;
                    corr = string.Empty;

                    // Reads a Correcao only when one exists at this index.
                    if (xmlDoc.GetElementsByTagName("ii:Correcao").Count > ix)
                        corr =  xmlDoc.GetElementsByTagName("ii:Correcao")[ix].InnerText;                    

                    // SituacaoInfo is not cleared in this method, so the first message is appended
                    // to whatever text the note already held. Example: two codes give "Erro:… |
                    // Mensagem:… | Correção:…", then a newline, then the second entry.
                    if (ix > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, msg, corr);
                }

                // These codes replace all the accumulated messages with the waiting text and set
                // Aguardando. Other codes leave Situacao as it was.
                if (cod.Equals("E92") || cod.Equals("E178"))
                {
                    //Gerou RPS
                    //Situacao 1 - Gerado com Sucesso hora de CONVERTER
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Treated as success: the text and Situacao are overwritten and the NFS-e query by
                // RPS is started.
                if (cod.Equals("E10") || cod.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    //Teve sucesso no envio das RPS, consultar para pegar número e codigo de verificação
                    new ConsultaNFSe().Consultar(nfse, certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }
        }

        /// <summary>
        /// Builds the batch query from the issuer's document, its municipal registration and the
        /// protocol number of the earlier submission.
        /// </summary>
        private Serializacao.servico_nfse.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarLoteRpsEnvio consultarLoteRps = new Serializacao.servico_nfse.ConsultarLoteRpsEnvio();
            consultarLoteRps.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPessoaEmpresa();
            // String length picks the element. Example: a 14-character value is sent as Cnpj, an
            // 11-character value as Cpf.
            consultarLoteRps.Prestador.CpfCnpj = new Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11
                      ? Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ItemChoiceType.Cnpj
                      : Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            long inscMunc = 0;
            // Empty or non-numeric text becomes "0", and parsing drops leading zeros. Example:
            // "000123" is sent as "123".
            inscMunc = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunc) ? inscMunc : 0;

            consultarLoteRps.Prestador.InscricaoMunicipal = inscMunc.ToString();
            consultarLoteRps.Protocolo = nfse.NumeroProtocolo;

            return consultarLoteRps;
        }

        /// <summary>
        /// Same pipeline as Consultar_LoteRPS, with a different request, file name, endpoint and
        /// reply parser.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio docXMLEnvio = Gera_NFSePorRPS(nfse);

            // Example: NumeroNota 123 and CodEmpresas 7 give "consulta_nfse_por_rps_123_7.xml".
            string nomeArquivo = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio));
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

                //Validações antes de enviar para a prefeitura
                //-------------------------------------------------------------------//
                ValidarXML(xmlDoc);
                //-------------------------------------------------------------------//

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Goes to URLConsultarNfse through ConsultarNfsePorRps.
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);

                //Processa Retorno
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                //funcionou, então apaga o arquivo
                System.IO.File.Delete(path);
            }
        }

        /// <summary>
        /// Also reached from the batch reply parser. Starting from Processado_Com_Erro with empty
        /// text means any path that does not overwrite them, including the exceptions thrown here,
        /// leaves the note marked as an error.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = Jalritor.NFS_e.UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlDoc.GetElementsByTagName("ii:InfNfse").Count > 0)
            {
                XmlNode inf_nfse = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(xmlDoc.ChildNodes, "ii:InfNfse");
                if (inf_nfse != null)
                {
                    // The borrower identification is optional in the reply; without it the
                    // document check below is skipped.
                    XmlNode identTomador = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(inf_nfse.ChildNodes, "ii:IdentificacaoTomador");

                    //Existe um caso onde caso o RPS esteja com o CNPJ do cliente como 0 (zero) o webservice pega a nota de outro cliente utilizansdo como critério o número da nota,
                    //Porém no retorno no identificador do tomador tem o CNPJ do Tomador, então foi criado essa validação
                    if (identTomador != null)
                    {
                        XmlNode id_cpf_cnpj = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(identTomador.ChildNodes, "ii:CpfCnpj");

                        if (id_cpf_cnpj != null)
                        {                            
                            string cpfCNPJ_Tomador = string.Empty;

                            XmlNode id_cpf = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(id_cpf_cnpj.ChildNodes, "ii:Cpf");
                            if (id_cpf != null)
                            {
                                if (!string.IsNullOrEmpty(id_cpf.InnerText))
                                    cpfCNPJ_Tomador = id_cpf.InnerText;
                            }

                            // Read after Cpf, so when both hold text the Cnpj value is used.
                            XmlNode id_cnpj = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(id_cpf_cnpj.ChildNodes, "ii:Cnpj");
                            if (id_cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(id_cnpj.InnerText))
                                    cpfCNPJ_Tomador = id_cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCNPJ_Tomador))
                            {
                                // This is an exact string comparison, so a document formatted
                                // differently from Cli_CPF_CNPJ counts as a mismatch. The throw
                                // happens before the note is marked successful.
                                if (!cpfCNPJ_Tomador.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }


                    string numero = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(inf_nfse.ChildNodes, "ii:Numero").InnerText;
                    // An empty number keeps the NumeroNFSe the note already had.
                    if (!string.IsNullOrEmpty(numero))
                        nfse.NumeroNFSe = numero;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // Stores the cleaned reply text, not the original string received.
                nfse.RetornoXML = xmlRetorno;

                if (xmlDoc.GetElementsByTagName("ii:CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("ii:CodigoVerificacao")[0].InnerText;

                if (xmlDoc.GetElementsByTagName("ii:OutrasInformacoes").Count > 0)
                {
                    string outrasInfo = xmlDoc.GetElementsByTagName("ii:OutrasInformacoes")[0].InnerText;

                    // The text is added, with a leading space, only when absent, so repeating the
                    // query does not duplicate it.
                    if (!nfse.MensagemAdicional.Contains(outrasInfo))   
                        nfse.MensagemAdicional += String.Format(" {0}", outrasInfo);

                    nfse.OutrasInformacoes = outrasInfo;
                    // The same text goes to OutrasInformacoes and to LinkNfse.
                    nfse.LinkNfse = outrasInfo;
                }

                // Uses NumeroNFSe as possibly updated above. Example: NFS-e 456 for company 7
                // gives "NFSe_456_7.xml".
                string nomeArquivo = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);

                // The NFS-e copy goes to the distribution folder, not the query folder.
                string path = path_Arquivos.NFSe_Distribuicao + @"\" + nomeArquivo;

                string xmlNFSe = string.Empty;
                // Takes the first ii:Nfse element with its own tag included.
                if (xmlDoc.GetElementsByTagName("ii:Nfse").Count > 0)
                    xmlNFSe = xmlDoc.GetElementsByTagName("ii:Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNFSe))
                {
                    // From here xmlDoc holds only that Nfse element, so the value lookups below
                    // search inside it; without one they search the whole reply.
                    xmlDoc.LoadXml(xmlNFSe);
                    xmlDoc.Save(path);
                }

                //Dados finais da Nota
                if (xmlDoc.GetElementsByTagName("ii:Aliquota").Count > 0)
                {
                    // Each value is taken from the first matching element in document order and is
                    // left unchanged when the element is absent.
                    nfse.Ret_Aliquota = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:Aliquota")[0].InnerText);
                }
                if (xmlDoc.GetElementsByTagName("ii:ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:ValorIss")[0].InnerText);
                }
                if (xmlDoc.GetElementsByTagName("ii:BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:BaseCalculo")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ii:ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:ValorLiquidoNfse")[0].InnerText);
                }

            }
            else if (xmlDoc.GetElementsByTagName("ii:Codigo").Count > 0)
            {
                #region Tratamento "Código - Mensagem - Correção"

                string cod = string.Empty;
                string msg = string.Empty;
                string corr = string.Empty;

                // Here SituacaoInfo was reset to empty at the top, so the messages start clean.
                for (int i = xmlDoc.GetElementsByTagName("ii:Codigo").Count, ix = 0; ix < i; ix++)
                {
                    cod = xmlDoc.GetElementsByTagName("ii:Codigo")[ix].InnerText;
                    msg = xmlDoc.GetElementsByTagName("ii:Mensagem")[ix].InnerText;

                    corr = string.Empty;

                    if (xmlDoc.GetElementsByTagName("ii:Correcao").Count > ix)
                        corr = xmlDoc.GetElementsByTagName("ii:Correcao")[ix].InnerText;

                    if (ix > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, msg, corr);
                }

                // Only the last code counts: these set Aguardando and replace the message list.
                if (cod.Equals("E92") || cod.Equals("E178"))
                {
                    //Gerou RPS
                    //Situacao 1 - Gerado com Sucesso hora de CONVERTER
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                if (cod.Equals("E10") || cod.Equals("E010"))
                {
                    // Only the text changes: Situacao stays Processado_Com_Erro and no further
                    // query is started, unlike the batch parser.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }

                #endregion
            }
            else
            {
                // Reached when the reply has neither an NFS-e nor error codes; the note keeps
                // Processado_Com_Erro with empty text.
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }

        }

        /// <summary>
        /// Identifies the RPS by number, series and type. Here the municipal registration is copied
        /// as text, without the numeric parse Gera_LoteRPS applies.
        /// </summary>
        private Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio consultarNFSe = new Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ConsultarNfseRpsEnvio();
            consultarNFSe.Prestador = new Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.tcIdentificacaoPessoaEmpresa();
            consultarNFSe.Prestador.CpfCnpj = new Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11
                      ? Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ItemChoiceType.Cnpj
                      : Jalritor.NFS_e.DBSeller_2_04.Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            consultarNFSe.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            consultarNFSe.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps();

            long numRPS = 0;            
            // Non-numeric text becomes "0" and leading zeros are dropped. Example: "00042" is sent
            // as "42".
            numRPS = long.TryParse(nfse.NumeroRPS, out numRPS) ? numRPS : 0;

            consultarNFSe.IdentificacaoRps.Numero = numRPS.ToString();
            consultarNFSe.IdentificacaoRps.Serie = nfse.SerieRPS;
            // Throws when TipoRPS cannot be converted to a signed byte, that is, a value outside
            // -128 to 127.
            consultarNFSe.IdentificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultarNFSe;
        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //O webservice não tem método pra consultar situação de lote, então tem que passar pelo métdo de consultar
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }

        /// <summary>
        /// The request is sent only if this returns normally; callers run it after the adjusted
        /// document is saved.
        /// </summary>
        private void ValidarXML(XmlDocument docXML)
        {
            List<Jalritor.NFS_e.UtilNfse.XMLHelper.SchemaXSD> schemaXSDs = new List<Jalritor.NFS_e.UtilNfse.XMLHelper.SchemaXSD>();

            // The first schema is tied to the nfse namespace. The XML signature schema is added
            // with an empty namespace.
            schemaXSDs.Add(new Jalritor.NFS_e.UtilNfse.XMLHelper.SchemaXSD() { NameSpace = "http://www.abrasf.org.br/nfse.xsd", Xsd = Schemas.Rec_XSD.nfse_v2_04 });
            schemaXSDs.Add(new Jalritor.NFS_e.UtilNfse.XMLHelper.SchemaXSD() { NameSpace = "", Xsd = Schemas.Rec_XSD.xmldsig_core_schema20020212 });

            XMLHelper.ValidarXML(docXML, schemaXSDs);
        }
    }
}
