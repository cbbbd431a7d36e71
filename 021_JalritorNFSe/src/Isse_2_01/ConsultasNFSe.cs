/*
 * Queries the municipal web service about an RPS batch or a single NFS-e and copies the results
 * onto the CAD_NFSe entity. Each public entry point follows the same steps. It builds a request
 * object, serializes it to a temporary file and reloads it as an XmlDocument. It then runs the
 * text replacement, transmits the document unsigned, hands the reply to a ProcessaRetorno_* method
 * and deletes the file. The batch reply handler can chain into a second query by RPS through
 * ConsultaNFSe when the batch reports success. The by-RPS handler fills in the NFS-e number,
 * verification code and amounts, and saves the returned Nfse element to the distribution folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Isse_2_01.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;


namespace Jalritor.NFS_e.Isse_2_01
{
    internal class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// The base class keeps the service configuration as _servicoNfse, which each Transmissao
        /// below is built from.
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {

        }

        /// <summary>
        /// The file name joins NumeroNota and CodEmpresas with no separator after "rps", e.g. note
        /// 15 of company 3 gives consulta_lote_rps15_3.xml.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio cnf = Gera_LoteRPS(nfse);
            string nomeArquivo = String.Format("consulta_lote_rps{0}_{1}.xml",
                                            nfse.NumeroNota,
                                            nfse.CodEmpresas);
            string caminho = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer ser = new System.Xml.Serialization.XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream escreverNoArquivo = new FileStream(caminho, System.IO.FileMode.Create);
            StreamWriter sw = new StreamWriter(escreverNoArquivo, Encoding.UTF8);
            ser.Serialize(escreverNoArquivo, cnf);
            escreverNoArquivo.Close();

            if (System.IO.File.Exists(caminho))
            {
                XmlDocument docXML = new XmlDocument();
                docXML.PreserveWhitespace = false;
                docXML.Load(caminho);

                // ChildNodes[1] is the root element because node 0 is the XML declaration written
                // by the serializer. The document is saved again so the file matches what is sent.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);
                docXML.Save(caminho);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                String xmlRetorno = transmissao.ConsultarLoteRPSEnvio(docXML);

                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);
                // Runs only if processing did not throw, so a failing reply leaves the request
                // file in place.
                System.IO.File.Delete(caminho);
            }
        }

        /// <summary>
        /// Three independent passes run over the same reply in order. The Situacao switch runs
        /// first, then the Codigo error list, then the amounts. A later pass can overwrite Situacao
        /// and SituacaoInfo set by an earlier one.
        /// </summary>
        void ProcessaRetorno_SituacaoLote(String xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var XMLRetorno = new XmlDocument();
            XMLRetorno.LoadXml(xmlRetorno);

            #region Retorno de erro de mensageria
                if (XMLRetorno.GetElementsByTagName("Situacao").Count > 0)
                {
                    String situacao = XMLRetorno.GetElementsByTagName("Situacao")[0].InnerText;
                    // Values other than "1" to "5" leave the entity unchanged here.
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

                            // The batch is complete, so a by-RPS query is started to fetch the
                            // NFS-e itself.
                            ConsultaNFSe consulta = new ConsultaNFSe();
                            consulta.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                            break;
                        case "5":
                            nfse.SituacaoInfo = "5 – Nfse cancelada;";
                            // A cancelled note still maps to Processado_Com_Sucesso here and also
                            // triggers the by-RPS query.
                            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                            ConsultaNFSe consulta2 = new ConsultaNFSe();
                            consulta2.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                            break;

                    }

                }

            #endregion

            #region XML de retorno possui Erro de validação
            if (XMLRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigoMsg = string.Empty;
                string msg = string.Empty;
                string correcao = string.Empty;

                var ld_total = XMLRetorno.GetElementsByTagName("Codigo").Count;
                // Every error is appended to SituacaoInfo. When the loop ends, codigoMsg holds
                // only the last code, so the checks below look at the final error alone.
                for (int ld_loop = 0; ld_loop < ld_total; ld_loop++)
                {
                    codigoMsg = XMLRetorno.GetElementsByTagName("Codigo")[ld_loop].InnerText;
                    msg = XMLRetorno.GetElementsByTagName("Mensagem")[ld_loop].InnerText;
                    correcao = string.Empty;
                    // Correcao is searched among the siblings of this Codigo, which keeps it tied
                    // to its own error. It stays empty when absent.
                    var noCorrecao = XMLHelper.FindNode(XMLRetorno.GetElementsByTagName("Codigo")[ld_loop].ParentNode.ChildNodes, "Correcao");
                    if (noCorrecao != null)
                        correcao = noCorrecao.InnerText;
                    
                    if (ld_loop > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoMsg, msg, correcao);
                }

                // Per the existing note, these codes mean the batch is still being processed. The
                // note becomes Aguardando, and the accumulated error text is replaced by a single
                // message.
                if (codigoMsg.Equals("E92") ||
                    codigoMsg.Equals("E178"))
                {//Lote não processado ainda...
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";

                }

                // Either spelling of this code is handled as a successful batch and starts the
                // by-RPS query, like Situacao 4.
                if (codigoMsg.Equals("E10") || codigoMsg.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consultaNFSePorRps = new ConsultaNFSe();
                    consultaNFSePorRps.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }


            }
            #endregion

            // The amounts are taken from the first matching element anywhere in the reply. Each is
            // set only when its tag exists, so missing tags keep earlier values.
            if (XMLRetorno.GetElementsByTagName("Aliquota").Count > 0)
            {
                nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("Aliquota")[0].InnerText);
            }
            if (XMLRetorno.GetElementsByTagName("ValorIss").Count > 0)
            {
                nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("ValorIss")[0].InnerText);
            }
            if (XMLRetorno.GetElementsByTagName("BaseCalculo").Count > 0)
            {
                nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("BaseCalculo")[0].InnerText);
            }
            if (XMLRetorno.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
            {
                nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
            }
        }

        /// <summary>
        /// Builds the batch query from the provider's document, municipal registration and
        /// NumeroProtocolo. The protocol comes from an earlier submission and is what the service
        /// looks the batch up by.
        /// </summary>
        ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio objCancelamento = new ConsultarLoteRpsEnvio();
            var prestador = objCancelamento.Prestador = new tcIdentificacaoPrestador();

            var docID = new tcCpfCnpj
            {
                ItemElementName = ((nfse.Emi_CPF_CNPJ).Count() <= 11) ? ItemChoiceType.Cpf : ItemChoiceType.Cnpj,
                Item = nfse.Emi_CPF_CNPJ
            };
            prestador.CpfCnpj = docID;

            long IM;
            // A non-numeric registration becomes "0", and parsing drops leading zeros, e.g.
            // "00123" is sent as "123".
            IM = long.TryParse(nfse.Emi_Inscricao_Municipal, out IM) ? IM : 0;
            prestador.InscricaoMunicipal = IM.ToString();

            objCancelamento.Protocolo = nfse.NumeroProtocolo;
            return objCancelamento;

        }

        /// <summary>
        /// Same flow as Consultar_LoteRPS, using the by-RPS request and reply handler. The file
        /// name here does include an underscore before the numbers.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            ConsultarNfseRpsEnvio cnf = Gera_NFSePorRPS(nfse);
            string nomeArquivo = String.Format("consulta_nfse_por_rps_{0}_{1}.xml",
                                            nfse.NumeroNota,
                                            nfse.CodEmpresas);
            string caminho = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer ser = new System.Xml.Serialization.XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream escreverNoArquivo = new FileStream(caminho, System.IO.FileMode.Create);
            StreamWriter sw = new StreamWriter(escreverNoArquivo, Encoding.UTF8);
            ser.Serialize(escreverNoArquivo, cnf);
            escreverNoArquivo.Close();

            if (System.IO.File.Exists(caminho))
            {
                XmlDocument docXML = new XmlDocument();
                docXML.PreserveWhitespace = false;
                docXML.Load(caminho);

                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);
                docXML.Save(caminho);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                String xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(docXML);

                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                System.IO.File.Delete(caminho);

            }
        }

        /// <summary>
        /// The status is set to Processado_Com_Erro with empty info up front, so any exception
        /// thrown below leaves the note in that state. It is raised to success only after the
        /// tomador check passes.
        /// </summary>
        void ProcessaRetorno_NFSePorRPS(String xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var XMLRetorno = new XmlDocument();
            XMLRetorno.LoadXml(xmlRetorno);
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";
            if (XMLRetorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                var infNfse = XMLHelper.FindNode(XMLRetorno.ChildNodes, "InfNfse");
                if (infNfse != null)
                {
                    //Verifica se o tomador da nota no banco é o mesmo do Webservice, não reserva números proibidos.
                    var identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        var cpfCnpjNo = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpjNo != null)
                        {
                            string cpfCnpj = string.Empty; ;
                            var cpf = XMLHelper.FindNode(cpfCnpjNo.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!String.IsNullOrEmpty(cpf.InnerText))
                                    cpfCnpj = cpf.InnerText;
                            }

                            // When both Cpf and Cnpj hold text, Cnpj wins because it is read
                            // second. If both are empty, no comparison is made.
                            var cnpj = XMLHelper.FindNode(cpfCnpjNo.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!String.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpj = cnpj.InnerText;
                            }

                            if (!String.IsNullOrEmpty(cpfCnpj))
                            {
                                if (!cpfCnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!",
                                                                                    nfse.NumeroNota,
                                                                                    nfse.SerieRPS));
                            }
                        }
                    }

                    // The number assigned by the service replaces NumeroNFSe only when it is not
                    // empty.
                    var numero = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!String.IsNullOrEmpty(numero))
                        nfse.NumeroNFSe = numero;
                }


                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                        // The stored reply is the text after special-character removal, not the
                        // raw transmission result.
                        nfse.RetornoXML = xmlRetorno;
                        if (XMLRetorno.GetElementsByTagName("CodigoVerificacao").Count > 0)
                            nfse.Codigo_Verificacao = XMLRetorno.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                        if (XMLRetorno.GetElementsByTagName("OutrasInformacoes").Count > 0)
                        {
                            var outrasInformacoes = XMLRetorno.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                            // OutrasInformacoes is appended to MensagemAdicional with a leading
                            // space, unless it is already contained there, so repeated queries do
                            // not duplicate it.
                            if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                                nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);
                            nfse.OutrasInformacoes = outrasInformacoes;
                            nfse.LinkNfse = outrasInformacoes;
                        }
                        
                        // Uses NumeroNFSe, which may just have been replaced by the number from
                        // the reply.
                        string nomeArquivo = String.Format("NFSe_{0}_{1}.xml",
                                                            nfse.NumeroNFSe,
                                                            nfse.CodEmpresas);

                        string caminho = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivo;

                        var XMLRetornoNFSe = string.Empty;
                        if (XMLRetorno.GetElementsByTagName("Nfse").Count > 0)
                            XMLRetornoNFSe = XMLRetorno.GetElementsByTagName("Nfse").Item(0).OuterXml;

                        if (!String.IsNullOrEmpty(XMLRetornoNFSe))
                        {
                            // XMLRetorno is reloaded with only the Nfse element. From here on the
                            // amount lookups search only inside that element. Without an Nfse
                            // element they search the whole reply.
                            XMLRetorno.LoadXml(XMLRetornoNFSe);
                            XMLRetorno.Save(caminho);
                        }

                        if (XMLRetorno.GetElementsByTagName("Aliquota").Count > 0)
                        {
                            nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("Aliquota")[0].InnerText);
                        }
                        if (XMLRetorno.GetElementsByTagName("ValorIss").Count > 0)
                        {
                            nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("ValorIss")[0].InnerText);
                        }
                        if (XMLRetorno.GetElementsByTagName("BaseCalculo").Count > 0)
                        {
                            nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("BaseCalculo")[0].InnerText);
                        }
                        if (XMLRetorno.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                        {
                            nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(XMLRetorno.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                        }

            }
            else
            {
                // A reply without InfNfse is reported as the service not returning the requested
                // note.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!",
                                nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Builds the by-RPS query from the provider's identification and the RPS number, series
        /// and type.
        /// </summary>
        ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio objConsultaNfsePorRps = new ConsultarNfseRpsEnvio();
            var prestador = objConsultaNfsePorRps.Prestador = new tcIdentificacaoPrestador();

            var docID = new tcCpfCnpj
            {
                ItemElementName = (nfse.Emi_CPF_CNPJ.Count() <= 11) ? ItemChoiceType.Cpf : ItemChoiceType.Cnpj,
                Item = nfse.Emi_CPF_CNPJ
            };
            prestador.CpfCnpj = docID;
            // Unlike Gera_LoteRPS, the registration is sent as stored, without numeric parsing.
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            
            var identificacaoRps = objConsultaNfsePorRps.IdentificacaoRps = new tcIdentificacaoRps();
            long numeroRps;
            // A non-numeric RPS number is sent as "0", and leading zeros are dropped, e.g. "0042"
            // becomes "42".
            numeroRps = long.TryParse(nfse.NumeroRPS, out numeroRps) ? numeroRps : 0;
            identificacaoRps.Numero = numeroRps.ToString();
            identificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws if TipoRPS does not fit an sbyte.
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return objConsultaNfsePorRps;

        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The batch-status query reuses the batch-result request and its reply handling
            // unchanged.
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
