/*
 * Sends two kinds of query to the Pronim 2.03 service, by batch protocol and by RPS, and writes
 * the answers into the CAD_NFSe. Each entry point builds a request object and serialises it to a
 * file in the query folder. It then strips the ABRASF namespace, replaces characters, saves the
 * file, sends it through Transmissao and hands the reply to a ProcessaRetorno method. A batch
 * reply that already holds InfNfse is handled as an RPS reply. Batch status 4 or 5, and codes E10
 * or E010, start a further query through ConsultaNFSe.
 */
using System;
using System.Linq;
using System.Text;
using Jalritor.NFS_e.Entidade;
using System.Xml;
using Jalritor.NFS_e.UtilNfse;
using System.IO;

namespace Jalritor.NFS_e.Pronim_2_03
{
    /// <summary>
    /// Queries of the Pronim 2.03 service, as 2.02 has them (the factory's class): queries for a
    /// submitted batch or a single RPS. Each query is written to a file in the query
    /// folder, adjusted, sent, and its reply is copied into the CAD_NFSe it was given.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {            
        }

        /// <summary>
        /// There is no underscore between "rps" and the note number, so note 123 of company 7 gives
        /// consulta_lote_rps123_7.xml.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.servico_nfse.ConsultarLoteRpsEnvio consulta = Gera_LoteRPS(nfse);

            // cria o arquivo  com trata os caracteres da NF a ser emitida
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string pathArquivo = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;
            System.Xml.Serialization.XmlSerializer serializer1 = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.ConsultarLoteRpsEnvio));
            // The FileStream is closed before the document is reloaded from the same path, so the
            // serialised bytes are on disk when Load runs.
            Stream fs1 = new FileStream(pathArquivo, FileMode.Create);
            StreamWriter file = new StreamWriter(fs1, Encoding.UTF8);
            serializer1.Serialize(fs1, consulta);
            fs1.Close();

            // If the file is missing, no query is sent and nfse keeps its previous state.
            if (File.Exists(pathArquivo))
            {
                XmlDocument doc = new System.Xml.XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(pathArquivo);

                #region Ajeitando XML

                // remover o namespace do XML
                doc.InnerXml = doc.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/nfse.xsd\"", string.Empty);
                // Todo caracter inválido não vai ser validado contra o XSD.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                #endregion

                // grava o novo arquivo
                doc.Save(pathArquivo);

                // A new Transmissao is created for each query, using this service's configuration
                // and the given certificate.
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string retorno = transmissao.ConsultarLoteRPSEnvio(doc);

                // The certificate and paths are passed on because some statuses start a follow-up
                // query, and an InfNfse reply writes a file to the distribution folder.
                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                // The query file is removed only after the reply has been processed.
                File.Delete(pathArquivo);
            }
        }

        /// <summary>
        /// There are three checks in order. InfNfse hands off and returns. Otherwise Situacao and
        /// then Codigo are each checked separately, so both can change nfse, and error lines are
        /// appended after the status text. A Situacao value outside 1..5 changes nothing.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //retirar caracteres especiais do XML
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos); // Caso o XML já possua os dados da NFSe, encaminha para processar XML com os dados de uma NFSe
                return;
            }

            if (doc.GetElementsByTagName("Situacao").Count > 0)
            {
                // Only the first Situacao element is read.
                string situacao = doc.GetElementsByTagName("Situacao")[0].InnerText;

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
                    // Status 4 records success and then runs a query by RPS through ConsultaNFSe
                    // for the same invoice.
                    case "4":
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    // Status 5 records the cancellation text but sets Processado_Com_Sucesso, and
                    // it runs the same follow-up query as status 4.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        ConsultaNFSe consulta1 = new ConsultaNFSe();
                        consulta1.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // Each Codigo is paired with the Mensagem at the same index, so a Mensagem is required
            // for every Codigo. After the loop, codigo holds only the last code, and only that
            // code decides the checks below. Codes E4 then E178 give Aguardando; E178 then E4 do
            // not.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                int qtdeItens = doc.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qtdeItens; i++)
                {
                    codigo = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    // Correcao is read only when one exists at this index. Otherwise the
                    // correction text stays empty.
                    if (doc.GetElementsByTagName("Correcao").Count > i)
                        correcao = doc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                /*E178 - Já existe uma NFS-e com esta numeração de RPS*/
                if ((codigo.Equals("E92") || codigo.Equals("E178")))
                {
                    // Setting Aguardando replaces all the error lines gathered in the loop with
                    // one fixed message.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                /*E10 - RPS já enviado*/
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    // E10 or E010 is treated like status 4: success is recorded and the follow-up
                    // query by RPS is run.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        /// <summary>
        /// A document longer than 11 characters is sent as Cnpj, otherwise as Cpf.
        /// </summary>
        private Serializacao.servico_nfse.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarLoteRpsEnvio consultaLoteRPS = new Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.ConsultarLoteRpsEnvio();

            Serializacao.servico_nfse.tcIdentificacaoPrestador prestador = consultaLoteRPS.Prestador = new Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.tcIdentificacaoPrestador();
            //Cnpj ou Cpf
            Serializacao.servico_nfse.tcCpfCnpj cpfcnpj = new Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.tcCpfCnpj
            {
                ItemElementName = ((nfse.Emi_CPF_CNPJ.Count() > 11) ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf),
                Item = nfse.Emi_CPF_CNPJ
            };
            prestador.CpfCnpj = cpfcnpj;

            long inscricao = 0;
            // A non-numeric registration number is sent as "0", and the round trip through long
            // drops leading zeros, so "00123" becomes "123".
            inscricao = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricao) ? inscricao : 0;
            prestador.InscricaoMunicipal = inscricao.ToString();

            consultaLoteRPS.Protocolo = nfse.NumeroProtocolo;

            return consultaLoteRPS;
        }

        /// <summary>
        /// This follows the same steps as Consultar_LoteRPS, with a consulta_nfse_por_rps_ file
        /// name and the RPS query request.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.servico_nfse.ConsultarNfseRpsEnvio consulta = Gera_NFSePorRPS(nfse);

            // cria o arquivo  com trata os caracteres da NF a ser emitida
            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string pathArquivo = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;
            System.Xml.Serialization.XmlSerializer serializer1 = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.ConsultarNfseRpsEnvio));
            Stream fs1 = new FileStream(pathArquivo, FileMode.Create);
            StreamWriter file = new StreamWriter(fs1, Encoding.UTF8);
            serializer1.Serialize(fs1, consulta);
            fs1.Close();

            if (File.Exists(pathArquivo))
            {
                XmlDocument doc = new System.Xml.XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(pathArquivo);

                #region Ajeitando XML

                // remover o namespace do XML
                doc.InnerXml = doc.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/nfse.xsd\"", string.Empty);
                // Todo caracter inválido não vai ser validado contra o XSD.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                #endregion

                // grava o novo arquivo
                doc.Save(pathArquivo);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string retorno = transmissao.ConsultarNFSeRpsEnvio(doc);

                ProcessaRetorno_NFSePorRPS(retorno, nfse, path_Arquivos);

                File.Delete(pathArquivo);
            }
        }

        /// <summary>
        /// Situacao is reset to Processado_Com_Erro and SituacaoInfo is emptied first. Any path
        /// that does not reach the success branch therefore leaves an error state, unless an E92 or
        /// E178 code sets Aguardando. If neither InfNfse nor Codigo is present, an exception is
        /// thrown.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            //retirar caracteres especiais do XML
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfse = XMLHelper.FindNode(doc.ChildNodes, "InfNfse");

                // Confere o tomador da NFSe retornada, para caso a numeração esteja repetida interromper o procedimento de emissão
                if (infNfse != null)
                {
                    // The customer check runs only when IdentificacaoTomador, CpfCnpj and a
                    // non-empty Cpf or Cnpj are all present. Cnpj is read after Cpf, so it wins
                    // when both are filled. A mismatch with Cli_CPF_CNPJ throws before any success
                    // data is written.
                    XmlNode identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        XmlNode cpfCnpjNode = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpjNode != null)
                        {
                            string cpfCnpj = string.Empty;
                            XmlNode cpfNode = XMLHelper.FindNode(cpfCnpjNode.ChildNodes, "Cpf");
                            if (cpfNode != null)
                            {
                                if (!string.IsNullOrEmpty(cpfNode.InnerText)) cpfCnpj = cpfNode.InnerText;
                            }
                            XmlNode cnpjNode = XMLHelper.FindNode(cpfCnpjNode.ChildNodes, "Cnpj");
                            if (cnpjNode != null)
                            {
                                if (!string.IsNullOrEmpty(cnpjNode.InnerText)) cpfCnpj = cnpjNode.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpj))
                            {
                                if (!cpfCnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // A Numero node is required under InfNfse. Empty text keeps the NumeroNFSe the
                    // invoice already had.
                    string numeroNfse = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNfse)) nfse.NumeroNFSe = numeroNfse;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The whole reply, after special characters are removed, is kept in RetornoXML.
                nfse.RetornoXML = xmlRetorno;

                if (doc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = doc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                // The text is appended to MensagemAdicional only when it is not already there, so
                // repeated queries do not duplicate it. MensagemAdicional must not be null for
                // Contains.
                if (doc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outrasInformacoes = doc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);

                    nfse.OutrasInformacoes = outrasInformacoes;
                    nfse.LinkNfse = outrasInformacoes;
                }

                // The distribution file name uses the NumeroNFSe just taken from the reply; NFSe
                // 456 of company 7 gives NFSe_456_7.xml.
                string nomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string pathArquivo = path_Arquivos.NFSe_Distribuicao + @"\" + nomeArquivo;

                string conteudoXML = string.Empty;

                // When an Nfse element exists, doc is reloaded with that element alone. The value
                // lookups below then read only from it; otherwise they read from the whole reply.
                if (doc.GetElementsByTagName("Nfse").Count > 0)
                    conteudoXML = doc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(conteudoXML))
                {
                    doc.LoadXml(conteudoXML);
                    doc.Save(pathArquivo);
                }

                // Each value below is taken from the first element of its name and converted with
                // ConversorHelper.RetornaValorDecimal.
                if (doc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (doc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (doc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (doc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
                return;
            }

            // Errors are gathered as in the batch reply. Here, E10 or E010 only changes the text,
            // so Situacao stays Processado_Com_Erro from the reset.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                int qtdeItens = doc.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qtdeItens; i++)
                {
                    codigo = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    if (doc.GetElementsByTagName("Correcao").Count > i)
                        correcao = doc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                /*E178 - Já existe uma NFS-e com esta numeração de RPS*/
                if ((codigo.Equals("E92") || codigo.Equals("E178")))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                /*E10 - RPS já enviado*/
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }
            }
            else
            {
                // A reply with neither an invoice nor error codes is reported as an exception
                // instead of being left in the error state.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Unlike the batch query, the registration number is copied as it is here.
        /// </summary>
        private Serializacao.servico_nfse.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarNfseRpsEnvio consulta = new Serializacao.servico_nfse.ConsultarNfseRpsEnvio();

            Serializacao.servico_nfse.tcIdentificacaoPrestador prestador = consulta.Prestador = new Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.tcIdentificacaoPrestador();
            //Cnpj ou Cpf
            Serializacao.servico_nfse.tcCpfCnpj cpfcnpj = new Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.tcCpfCnpj
            {
                ItemElementName = ((nfse.Emi_CPF_CNPJ.Count() > 11) ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf),
                Item = nfse.Emi_CPF_CNPJ
            };
            prestador.CpfCnpj = cpfcnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            Serializacao.servico_nfse.tcIdentificacaoRps rps = consulta.IdentificacaoRps = new Jalritor.NFS_e.Pronim_2_03.Serializacao.servico_nfse.tcIdentificacaoRps();
            long numero = 0;
            // A non-numeric RPS number is sent as "0", and leading zeros are dropped, so "0042"
            // becomes "42".
            numero = long.TryParse(nfse.NumeroRPS, out numero) ? numero : 0;

            rps.Numero = numero.ToString();
            rps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws on an RPS type outside -128..127.
            rps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consulta;
        }

        /// <summary>
        /// Checking a batch's status is the batch query itself, with the same follow-ups.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
