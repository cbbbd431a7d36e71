/*
 * Sends a query for an already issued service invoice identified by its RPS number and writes the
 * answer back onto the given CAD_NFSe. Consultar_NFSePorRPS builds the request in Gera_NFSePorRPS
 * and serializes it to a temporary file. It rewrites the file's characters, sends it through
 * Transmissao and hands the response string to ProcessaRetorno_NFSePorRPS. That method decides the
 * outcome: an InfNfse element means success, Codigo elements mean a list of errors, and anything
 * else throws. On success it also stores the returned Nfse element as a file in the distribution
 * folder.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Megasoft_2_02
{
    class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Megasoft_2_02.Serializacao.servico_nfse.ConsultarNfseRpsEnvio consulta_Nfse = Gera_NFSePorRPS(nfse);

            // With NumeroNota 123 and CodEmpresas 5 the temporary file is
            // consulta_nfse_por_rps_123_5.xml in the NFSe_Consulta folder.
            string nomeArquivo = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            XmlSerializer ser = new XmlSerializer(typeof(Megasoft_2_02.Serializacao.servico_nfse.ConsultarNfseRpsEnvio));
            Stream s = new FileStream(path, FileMode.Create);
            StreamWriter sr = new StreamWriter(s, System.Text.Encoding.UTF8);

            // The serializer writes straight to the file stream, and closing it flushes the file
            // so it can be reloaded below.
            ser.Serialize(s, consulta_Nfse);
            s.Close();

            // If the file is missing, nothing is sent and nfse keeps its previous state.
            if (File.Exists(path))
            {
                XmlDocument xmlDoc_Retorno = new XmlDocument();
                xmlDoc_Retorno.PreserveWhitespace = false;
                xmlDoc_Retorno.Load(path);

                // Characters are substituted in the children of the first node before saving, so
                // the XML sent is the rewritten version and not the raw serializer output.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc_Retorno.ChildNodes[0].ChildNodes);

                xmlDoc_Retorno.Save(path);

                Transmissao tr = new Transmissao(_servicoNfse, certificado);
                string retornoEnvio = tr.ConsultarNFSeRpsEnvio(xmlDoc_Retorno);

                ProcessaRetorno_NFSePorRPS(retornoEnvio, nfse, path_Arquivos);

                // The temporary file is deleted only after processing returns; if
                // ProcessaRetorno_NFSePorRPS throws, the file stays on disk.
                File.Delete(path);
            }

        }

        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRps_Envio = new XmlDocument();
            xmlRps_Envio.LoadXml(xmlRetorno);

            // Defaults to error; only the InfNfse branch and the E92/E178 case below change
            // Situacao.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlRps_Envio.GetElementsByTagName("InfNfse").Count > 0)
            {
                // The tag count above searches the whole document, so success is recorded even if
                // FindNode does not return an InfNfse node here.
                XmlNode InfNfse = XMLHelper.FindNode(xmlRps_Envio.ChildNodes, "InfNfse");

                if (InfNfse != null)
                {
                    XmlNode IdentificacaoTomador = XMLHelper.FindNode(InfNfse.ChildNodes, "IdentificacaoTomador");

                    if (IdentificacaoTomador != null)
                    {
                        // When both Cpf and Cnpj are non-empty, Cnpj wins because it is read
                        // second; if the returned borrower differs from Cli_CPF_CNPJ, the RPS
                        // number is reported as already used.
                        XmlNode CpfCnpj = XMLHelper.FindNode(IdentificacaoTomador.ChildNodes, "CpfCnpj");

                        if (CpfCnpj != null)
                        {
                            string cpfCnpjTomador = string.Empty;

                            XmlNode Cpf = XMLHelper.FindNode(CpfCnpj.ChildNodes, "Cpf");

                            if (Cpf != null)
                            {
                                if (!string.IsNullOrEmpty(Cpf.InnerText))
                                    cpfCnpjTomador = Cpf.InnerText;
                            }

                            XmlNode Cnpj = XMLHelper.FindNode(CpfCnpj.ChildNodes, "Cnpj");

                            if (Cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(Cnpj.InnerText))
                                    cpfCnpjTomador = Cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpjTomador))
                            {
                                if (!cpfCnpjTomador.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // NumeroNFSe is replaced only when the returned Numero is non-empty, and it is
                    // set before the distribution file name is built from it.
                    string numeroNfse = XMLHelper.FindNode(InfNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNfse))
                        nfse.NumeroNFSe = numeroNfse;
                }
                
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                nfse.RetornoXML = xmlRetorno;

                // GetElementsByTagName searches the whole response and the first match is taken.
                if (xmlRps_Envio.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRps_Envio.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlRps_Envio.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outrasInfo = xmlRps_Envio.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The extra text is appended once, with a leading space, and the same text is
                    // also stored as LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outrasInfo))
                        nfse.MensagemAdicional += String.Format(" {0}", outrasInfo);

                    nfse.OutrasInformacoes = outrasInfo;
                    nfse.LinkNfse = outrasInfo;
                }                   

                #region Salvar NFSE como arquivo

                //Salva arquivo XML em disco após envio com sucesso
                var nomeArquivo = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);

                // With NumeroNFSe 456 and CodEmpresas 5 the file is NFSe_456_5.xml in the
                // NFSe_Distribuicao folder.
                var path = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivo;

                var parteNFSeNotaCaria = string.Empty;

                if (xmlRps_Envio.GetElementsByTagName("Nfse").Count > 0)
                    parteNFSeNotaCaria = xmlRps_Envio.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(parteNFSeNotaCaria))
                {
                    // Reloading the document with only the Nfse fragment narrows the value lookups
                    // below to that element when it exists.
                    xmlRps_Envio.LoadXml(parteNFSeNotaCaria);
                    xmlRps_Envio.Save(path);
                }

                #endregion

                #region Tratamento retorno

                // Each returned amount is converted to decimal by ConversorHelper and copied only
                // if the tag is present.
                if (xmlRps_Envio.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlRps_Envio.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (xmlRps_Envio.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlRps_Envio.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xmlRps_Envio.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlRps_Envio.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xmlRps_Envio.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlRps_Envio.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }

                #endregion
            }
            else if (xmlRps_Envio.GetElementsByTagName("Codigo").Count > 0)
            {
                string cod = string.Empty;
                string msg = string.Empty;
                string cor = string.Empty;

                // The i-th Codigo is paired with the i-th Mensagem and, when there are enough of
                // them, the i-th Correcao. For example, two errors give two "Erro:… | Mensagem:… |
                // Correção:…" lines separated by a newline.
                int qtdRetErro = xmlRps_Envio.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qtdRetErro; i++)
                {
                    cod = xmlRps_Envio.GetElementsByTagName("Codigo")[i].InnerText;
                    msg = xmlRps_Envio.GetElementsByTagName("Mensagem")[i].InnerText;
                    
                    cor = string.Empty;

                    if (xmlRps_Envio.GetElementsByTagName("Correcao").Count > i)
                        cor = xmlRps_Envio.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, msg, cor);
                }

                // cod holds the last code in the loop, so only the last error decides this case;
                // it replaces the error text and sets Aguardando.
                if (cod.Equals("E92") || cod.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // This replaces only the text, so Situacao stays Processado_Com_Erro.
                if (cod.Equals("E10") || cod.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }
            }
            else
            {
                // The response had neither InfNfse nor Codigo.
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Fills only the provider identification and the RPS number of the request.
        /// </summary>
        private Megasoft_2_02.Serializacao.servico_nfse.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            var nfse_Envio = new Megasoft_2_02.Serializacao.servico_nfse.ConsultarNfseRpsEnvio();

            // An Emi_CPF_CNPJ longer than 11 characters (for example 14 digits) is tagged Cnpj; 11
            // or fewer is tagged Cpf.
            var prestador = nfse_Envio.Prestador = new Megasoft_2_02.Serializacao.servico_nfse.tcIdentificacaoPrestador()
            {
                CpfCnpj = new Megasoft_2_02.Serializacao.servico_nfse.tcCpfCnpj()
                {
                    ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? Megasoft_2_02.Serializacao.servico_nfse.ItemChoiceType.Cnpj : Megasoft_2_02.Serializacao.servico_nfse.ItemChoiceType.Cpf,
                    Item = nfse.Emi_CPF_CNPJ,
                },
                InscricaoMunicipal = nfse.Emi_Inscricao_Municipal
            };

            var identificacaoRps = nfse_Envio.IdentificacaoRps = new Megasoft_2_02.Serializacao.servico_nfse.tcIdentificacaoRps();

            Int64 numRps = 0;
            // A non-numeric or empty NumeroRPS becomes "0", and leading zeros are dropped, so
            // "00123" becomes "123".
            numRps = Int64.TryParse(nfse.NumeroRPS, out numRps) ? numRps : 0;

            identificacaoRps.Numero = numRps.ToString();

            return nfse_Envio;
        }        
    }
}
