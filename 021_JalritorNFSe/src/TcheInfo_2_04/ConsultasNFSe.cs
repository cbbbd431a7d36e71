/*
 * Looks up an issued NFS-e by its RPS identification and records the outcome on the CAD_NFSe
 * passed in. Consultar_NFSePorRPS gets the request object from Gera_NFSePorRPS, writes it to a
 * temporary XML file in the query folder, reloads and cleans that file, sends it through
 * Transmissao and passes the reply text to ProcessaRetorno_NFSePorRPS. That last step reads the
 * reply and writes back onto the same nfse object: status, status text, NFS-e number, verification
 * code and returned tax values. When the reply holds an Nfse element, it also saves that element
 * as a file in the distribution folder.
 */
using System;
using System.Linq;
using System.Text;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.TcheInfo_2_04.Serializacao;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Serialization;
using Evvavex.Util;

namespace Jalritor.NFS_e.TcheInfo_2_04
{
    /// <summary>
    /// Supplies the query-by-RPS operation on top of Consultas and uses the inherited _servicoNfse
    /// to hand the service settings to Transmissao.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        #region Consulta da NFSe por RPS
        /// <summary>
        /// Needs path_Arquivos.NFSe_Consulta to name an existing folder, because the request is
        /// written there before anything is sent.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            #region Cria Arquivo XML


            ConsultarNfseRpsEnvio consultarNfsePorRps = Gera_NFSePorRPS(nfse);


            // The file name uses the note number and company code, so a second query for the same
            // pair overwrites the earlier file.
            string strNomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml",
                                                    nfse.NumeroNota,
                                                    nfse.CodEmpresas);

            string strCaminhoArquivo = path_Arquivos.NFSe_Consulta + @"\" + strNomeArquivo;

            //serializa o XML e cria o arquivo
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));

            // The serializer writes straight to this stream, and closing it flushes the file
            // before the existence check and reload below.
            Stream stream = new FileStream(strCaminhoArquivo, FileMode.Create);
            StreamWriter stmwForm = new StreamWriter(stream, System.Text.Encoding.UTF8);


            serializer.Serialize(stream, consultarNfsePorRps);
            stream.Close();

            #endregion

            //tratar retorno  
            if (File.Exists(strCaminhoArquivo))
            {
                // The request is read back as a DOM so that it can be cleaned and then passed to
                // Transmissao as an XmlDocument.
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(strCaminhoArquivo);

                // Applies the character substitution helper to the children of the document's
                // first node, then saves the result so the file matches what is transmitted.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[0].ChildNodes);

                xmlDoc.Save(strCaminhoArquivo);

                // A new Transmissao is built for each query, using this service's settings and the
                // caller's certificate.
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string XMLRetorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc, nfse);

                ProcessaRetorno_NFSePorRPS(XMLRetorno, nfse, path_Arquivos);

                // The temporary file is deleted only after transmission and reply processing both
                // return; if either throws, the file stays in the folder.
                File.Delete(strCaminhoArquivo);
            }

        }

        /// <summary>
        /// Turns the reply into a state on nfse in one of three ways: an InfNfse element means
        /// success, Codigo elements mean a list of errors, and anything else throws.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {


            #region Abre Retorno
            //Remover caracter estranho            
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Pessimistic defaults; only the success branch and the pending codes below replace
            // Situacao.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";
            #endregion

            #region Processar Retorno

            // Only the success branch is chosen when the reply holds at least one InfNfse, even if
            // Codigo elements are present as well.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfse = XMLHelper.FindNode(xmlDoc.ChildNodes, "InfNfse");

                if (infNfse != null)
                {
                    // Checks the taker's document on the returned note against the one on our
                    // record before accepting the note as ours.
                    XmlNode identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        XmlNode cpfCnpj = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");

                        if (cpfCnpj != null)
                        {
                            string numeroDocTomador = string.Empty;

                            XmlNode cpf = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    numeroDocTomador = cpf.InnerText;
                            }

                            // Cnpj is read after Cpf, so a non-empty Cnpj wins when both are
                            // filled.
                            XmlNode cnpj = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    numeroDocTomador = cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(numeroDocTomador))
                            {
                                // A mismatch means the RPS number returned a note issued to
                                // another taker, so the number is reported as already used and
                                // processing stops before any field is changed.
                                if (!numeroDocTomador.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!",
                                                                                    nfse.NumeroNota,
                                                                                    nfse.SerieRPS));
                            }
                        }
                    }

                    // An empty Numero leaves the NFS-e number already on the record unchanged.
                    string numeroNFSe = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;


                // These lookups search the whole reply and take the first match in document order.
                if (xmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outrasInformacoes = xmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The containment check keeps repeated queries from appending the same text to
                    // MensagemAdicional more than once.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);

                    nfse.OutrasInformacoes = outrasInformacoes;
                    nfse.LinkNfse = outrasInformacoes;
                }

                #region Criar Arquivo XML de NFSe
                // NumeroNFSe here is the value just read from the reply, or the earlier value if
                // the reply had none.
                string strNomeArquivo = string.Format("NFSe_{0}_{1}.xml",
                                                    nfse.NumeroNFSe,
                                                    nfse.CodEmpresas);

                string strCaminhoArquivo = path_Arquivos.NFSe_Distribuicao + @"\" + strNomeArquivo;

                string strlistXMLNFSe = string.Empty;
                if (xmlDoc.GetElementsByTagName("Nfse").Count > 0)
                    strlistXMLNFSe = xmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(strlistXMLNFSe))
                {
                    // From here on xmlDoc holds only the Nfse fragment, so the tax lookups below
                    // search inside that element when it existed, and the full reply otherwise.
                    xmlDoc.LoadXml(strlistXMLNFSe);
                    xmlDoc.Save(strCaminhoArquivo);
                }
                #endregion

                // Each tax value is overwritten only when its element exists, so absent tags keep
                // the values already on the record.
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
            else if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                // These are declared outside the loop so that, after it finishes, code holds the
                // last error code for the checks below.
                string code = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                // Codigo and Mensagem are matched by index, which assumes each error has a
                // Mensagem; otherwise the indexer returns null and InnerText throws. Correcao is
                // read from the same error element as Codigo and is left empty when absent.
                for (int i = 0, qtd = xmlDoc.GetElementsByTagName("Codigo").Count; i < qtd; i++)
                {
                    code = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    XmlNode correcaoNode = xmlDoc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (correcaoNode != null)
                        correcao = correcaoNode.InnerText;

                    // Each error goes on its own line, for example "Erro:X | Mensagem:Y |
                    // Correção:" for an error with no Correcao element.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}",
                                                        code,
                                                        mensagem,
                                                        correcao);
                }

                // Only the last code in the list is tested. Either of these two values turns the
                // result into waiting status and replaces the accumulated error text.
                if (code.Equals("E92") || code.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Only the status text is replaced here; Situacao keeps the value set at the start
                // of the method.
                if (code.Equals("E10") || code.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }
            }
            else
            {
                // A reply with neither InfNfse nor Codigo is treated as no answer and raised to
                // the caller, leaving the error defaults on nfse.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!",
                                                            nfse.NumeroNota,
                                                            nfse.SerieRPS));
            }

            #endregion
        }

        /// <summary>
        /// Builds the query payload from the issuer's identification and the RPS number, series and
        /// type held on nfse.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio consultarNfsePorRps = new ConsultarNfseRpsEnvio();

            tcIdentificacaoPessoaEmpresa identificacaoPrestador = consultarNfsePorRps.Prestador = new tcIdentificacaoPessoaEmpresa();

            // The document type comes from the length of the issuer's document string, for example
            // 14 characters gives Cnpj and 11 gives Cpf.
            tcCpfCnpj prestadorCpfCnpj = new tcCpfCnpj()
            {
                ItemElementName = (nfse.Emi_CPF_CNPJ.Count() > 11) ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ,
            };

            identificacaoPrestador.CpfCnpj = prestadorCpfCnpj;
            identificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            tcIdentificacaoRps identificacaoRps = consultarNfsePorRps.IdentificacaoRps = new tcIdentificacaoRps();

            long numeroRPS = 0;
            // A non-numeric RPS number is sent as "0", and leading zeros are dropped, so "00123"
            // becomes "123".
            numeroRPS = long.TryParse(nfse.NumeroRPS, out numeroRPS) ? numeroRPS : 0;
            identificacaoRps.Numero = numeroRPS.ToString();
            identificacaoRps.Serie = nfse.SerieRPS;
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);


            return consultarNfsePorRps;
        }
        #endregion
    }
}
