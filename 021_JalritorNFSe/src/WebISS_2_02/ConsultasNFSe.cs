/*
 * Queries the WebISS 2.02 service for the status of a submitted RPS batch, or for the NFS-e issued
 * for one RPS, and records the result on the CAD_NFSe. Both query entry points follow the same
 * path. A request object is built and serialized to a work file in the query folder, then reloaded
 * and cleaned. It is saved unsigned and sent through Transmissao, and the reply is parsed before
 * the work file is deleted. Consultar_SituacaoLote simply runs the batch query. A batch reply that
 * already contains InfNfse is handed to the by-RPS parser, while statuses 4 and 5 and error E10
 * start a further by-RPS lookup through ConsultaNFSe.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.WebISS_2_02.Serializacao;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.WebISS_2_02
{
    class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio loteRpsEnvio = Gera_LoteRPS(nfse);
            // There is no separator between "rps" and the number: note 15 of company 3 gives
            // "consulta_lote_rps15_3.xml".
            string nomeXMLGeradoTortafen = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoConsulta = path_Arquivos.NFSe_Consulta + "\\" + nomeXMLGeradoTortafen;
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            // FileMode.Create replaces any leftover file, and the stream is closed before the file
            // is reloaded.
            Stream fs = new FileStream(arquivoConsulta, FileMode.Create);
            StreamWriter streamWriter = new StreamWriter(fs, Encoding.UTF8);
            serializer.Serialize(fs, loteRpsEnvio);
            fs.Close();
            if (File.Exists(arquivoConsulta))
            {
                // Alterado o uso da classe EntityXmlDocument para XmlDocument por causa que EntityXmlDocument adiona sufixo "p1:" nos namespaces.
                // A tag Signature estava com p1 e assim gerava erro ao validar esta tag com o metodo GetPublicKey, no script XML, foi identificado o 
                // seguinte erro: A chamada TransformPostLoadData no método de transformação 'http://www.w3.org/2000/09/xmldsig#RSA-SHA1' falhou.
                XmlDocument docArquivo = new XmlDocument();
                docArquivo.PreserveWhitespace = false;
                docArquivo.Load(arquivoConsulta);
                // ChildNodes[0] is the XML declaration written by XmlSerializer, so index 1 is the
                // root whose children are cleaned.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docArquivo.ChildNodes[1].ChildNodes);

                // Unlike cancellation, queries are not signed; the cleaned document is saved and
                // sent as it is.
                docArquivo.Save(arquivoConsulta);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarLoteRPSEnvio(docArquivo);

                // The parser can throw NFSeCustomException through the by-RPS parser, and in that
                // case the work file is not deleted.
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                //Excluir XML Gerado
                File.Delete(arquivoConsulta);
            }
        }
        /// <summary>
        /// Handles a batch reply in two stages. First, an issued note (InfNfse) or a numeric batch
        /// status decides the state. Then any Codigo errors are appended on top, whichever of those
        /// stages ran.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            //A Consulta LOTE RPS pode vir uma NFSe gerada ou Mensagem de Erro.
            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                // The already cleaned reply is passed on and cleaned again inside; that parser
                // also resets Situacao and SituacaoInfo before filling them.
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
            }
            else if (doc.GetElementsByTagName("Situacao").Count > 0 && Evvavex.Util.ConversorHelper.Int(doc.GetElementsByTagName("Situacao")[0].InnerText) > 0)
            {
                string Situacao = doc.GetElementsByTagName("Situacao")[0].InnerText;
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
                        var consultaNFSe = new ConsultaNFSe();
                        // Statuses 4 and 5 both record success and then run a second query by RPS
                        // through ConsultaNFSe with the by-RPS service type.
                        consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // Status 5 is stored as Processado_Com_Sucesso; only SituacaoInfo mentions
                        // the cancellation.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        var consultaNFSeCancelada = new ConsultaNFSe();
                        consultaNFSeCancelada.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // This block runs after either branch above, so errors are appended to the
            // SituacaoInfo those branches set, or to the note's earlier text if neither ran.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codErro = string.Empty;
                string mensagemErro= string.Empty;
                string correcao= string.Empty;

                // Mensagem is indexed alongside Codigo, so their counts must match.
                int count = doc.GetElementsByTagName("Codigo").Count;
                for (var i = 0; i < count; i++)
                {
                    codErro = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagemErro = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // The indexer returns the first direct child element of the parent named
                    // Correcao, or null, which leaves the correction empty.
                    XmlElement nodeCorrecao = doc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (nodeCorrecao != null)
                        correcao = nodeCorrecao.InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codErro, mensagemErro, correcao);
                }

                //O lote foi recebido, mas está aguardando o processamento do mesmo. Logo depois está pronto e já pode puxar a consulta de NFSe por RPS.
                if (codErro.Equals("E92")||codErro.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    // This replaces the whole SituacaoInfo, discarding the error lines built by
                    // the loop.
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //E10 --> Lote não encontrado (Acontece com Aparecida e Goiânia.(Provedor SigCorp)
                if (codErro.Equals("E10")||codErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    // E10 or E010 is treated as success, and a by-RPS query is made to fetch the
                    // note.
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Fazemos uma nova consulta pois acreditamos que o XML esteja no municipio para ser retornado.
                    var consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

        }
        /// <summary>
        /// Builds the batch status request from the issuer's document, municipal registration and
        /// the note's protocol number.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            var Gera_Loterps = new ConsultarLoteRpsEnvio();

            var Prestador = Gera_Loterps.Prestador = new tcIdentificacaoPrestador();
            
            // More than 11 characters counts as a CNPJ, e.g. 14 characters gives Cnpj and 11 gives
            // Cpf.
            var tcCpfCnpj = new tcCpfCnpj { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            Prestador.CpfCnpj = tcCpfCnpj;

            long inscricaoMunicipal = 0;
            // The registration is normalised through long, e.g. "00123" becomes "123". A
            // non-numeric value, or one too large for long, is sent as "0".
            inscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;
            Prestador.InscricaoMunicipal = inscricaoMunicipal.ToString();
         
            Gera_Loterps.Protocolo = nfse.NumeroProtocolo;

            return Gera_Loterps;
        }

        /// <summary>
        /// Queries the NFS-e issued for the note's RPS number, series and type, in the same build,
        /// save, send, parse and delete order as the batch query.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio Gera_ConsultarNfseRps = Gera_NFSePorRPS(nfse);
            // For example, note 15 of company 3 gives "consulta_nfse_por_rps_15_3.xml".
            string nomeXMLGeradoTortafen = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoConsulta = path_Arquivos.NFSe_Consulta + "\\" + nomeXMLGeradoTortafen;
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream fs = new FileStream(arquivoConsulta, FileMode.Create);
            StreamWriter streamWriter = new StreamWriter(fs, Encoding.UTF8);
            serializer.Serialize(fs, Gera_ConsultarNfseRps);
            fs.Close();
            if (File.Exists(arquivoConsulta))
            {
                // Alterado o uso da classe EntityXmlDocument para XmlDocument por causa que EntityXmlDocument adiona sufixo "p1:" nos namespaces.
                // A tag Signature estava com p1 e assim gerava erro ao validar esta tag com o metodo GetPublicKey, no script XML, foi identificado o 
                // seguinte erro: A chamada TransformPostLoadData no método de transformação 'http://www.w3.org/2000/09/xmldsig#RSA-SHA1' falhou.
                XmlDocument docArquivo = new XmlDocument();
                docArquivo.PreserveWhitespace = false;
                docArquivo.Load(arquivoConsulta);
                // Index 1 skips the XML declaration, so only the root's children are cleaned.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docArquivo.ChildNodes[1].ChildNodes);

                docArquivo.Save(arquivoConsulta);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(docArquivo);

                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                //Excluir XML Gerado
                File.Delete(arquivoConsulta);
            }
        }
        /// <summary>
        /// Parses a by-RPS reply into one of three outcomes. When InfNfse is present, the note is
        /// validated, marked successful and filled from the reply, and the Nfse element is stored
        /// in the distribution folder. When only Codigo elements are present, they become error
        /// text. Any other reply makes the method throw.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            // The note starts as Processado_Com_Erro with empty info, so a reply that only carries
            // errors leaves it in error. The error loop below also starts from empty text.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                //VALIDA A NOTA
                XmlNode xmlNode = XMLHelper.FindNode(doc.ChildNodes, "InfNfse");
                if (xmlNode != null)
                {
                    XmlNode xmlNodeIdentificacaoTomador = XMLHelper.FindNode(xmlNode.ChildNodes, "IdentificacaoTomador");
                    if (xmlNodeIdentificacaoTomador != null)
                    {
                        XmlNode xmlNodeCpfCnpj = XMLHelper.FindNode(xmlNodeIdentificacaoTomador.ChildNodes, "CpfCnpj");
                        if (xmlNodeCpfCnpj != null)
                        {
                            string cpfCnpj = string.Empty;

                            XmlNode xmlNodeCpf = XMLHelper.FindNode(xmlNodeCpfCnpj.ChildNodes, "Cpf");
                            if (xmlNodeCpf != null)
                            {
                                if (!string.IsNullOrEmpty(xmlNodeCpf.InnerText))
                                    cpfCnpj = xmlNodeCpf.InnerText;
                            }

                            XmlNode xmlNodeCnpj = XMLHelper.FindNode(xmlNodeCpfCnpj.ChildNodes, "Cnpj");
                            if (xmlNodeCnpj != null)
                            {
                                if (!string.IsNullOrEmpty(xmlNodeCnpj.InnerText))
                                    cpfCnpj = xmlNodeCnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpj))
                            {
                                // The comparison is an exact string match against the client's
                                // document; a different tomador means the RPS number was already
                                // used by another note, and the method throws.
                                if (!cpfCnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    var numeroNFSe = XMLHelper.FindNode(xmlNode.ChildNodes, "Numero").InnerText;

                    // An empty Numero keeps the NFS-e number the note already had.
                    if (!string.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;

                }

                // Success is recorded whenever InfNfse appears in the reply, even if FindNode did
                // not return the node.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (doc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = doc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (doc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    var outrasInformacoes = doc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The text is appended with a leading space only when MensagemAdicional does
                    // not already contain it, so repeated queries do not duplicate it.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);

                    nfse.OutrasInformacoes = outrasInformacoes;
                    // OutrasInformacoes and LinkNfse receive the same text.
                    nfse.LinkNfse = outrasInformacoes;
                }

                //Gravar Arquivo Da NFSe Gerado Pela Prefeitura Na Pasta Distribuição
                var nomeXMLGeradoDistribuicao = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                var enderecoXMLGeradoDistribuicao = path_Arquivos.NFSe_Distribuicao + "\\" + nomeXMLGeradoDistribuicao;

                var docArquivoNFSe = string.Empty;
                if (doc.GetElementsByTagName("Nfse").Count > 0)
                    docArquivoNFSe = doc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(docArquivoNFSe))
                {
                    // From here on, doc holds only the Nfse element, so the value lookups below
                    // search inside it. If there was no Nfse, they search the whole reply.
                    doc.LoadXml(docArquivoNFSe);
                    doc.Save(enderecoXMLGeradoDistribuicao);
                }

                //SALVAR DADOS DA NOTA BASEADO NO XML RECEBIDO
                if (doc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = UtilNfse.ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (doc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = UtilNfse.ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (doc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = UtilNfse.ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (doc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = UtilNfse.ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
            else if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codErro = string.Empty;
                string mensagemErro= string.Empty;
                string correcao= string.Empty;

                // Mensagem is read at the same index as Codigo, so the reply must carry them in
                // matching counts.
                int count = doc.GetElementsByTagName("Codigo").Count;
                for (var i = 0; i < count; i++)
                {
                    codErro = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagemErro = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    XmlElement nodeCorrecao = doc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (nodeCorrecao != null)
                        correcao = nodeCorrecao.InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codErro, mensagemErro, correcao);
                }

                //O lote foi recebido, mas está aguardando o processamento do mesmo. Logo depois está pronto e já pode puxar a consulta de NFSe por RPS.
                if (codErro.Equals("E92")||codErro.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //E10 --> Lote não encontrado (Acontece com Aparecida e Goiânia.(Provedor SigCorp)
                if (codErro.Equals("E10")||codErro.Equals("E010"))
                {
                    // Here E10 or E010 changes only the text; Situacao stays Processado_Com_Erro
                    // and no further query is made.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }
            }
            else
            {
                // A reply with neither a note nor error codes throws, so the caller's work file is
                // left in place.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }
        /// <summary>
        /// Builds the by-RPS request from the issuer's identity and the RPS number, series and
        /// type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            var Gera_NFSePorRPS = new ConsultarNfseRpsEnvio();
            
            //Prestador
            var Prestador = Gera_NFSePorRPS.Prestador = new tcIdentificacaoPrestador();

            var tcCpfCnpj = new tcCpfCnpj { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            Prestador.CpfCnpj = tcCpfCnpj;
            // Here the registration is sent as stored, unlike Gera_LoteRPS, which normalises it
            // through long.
            Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            //Indetificacao RPS
            var IdentificacaoRps = Gera_NFSePorRPS.IdentificacaoRps = new tcIdentificacaoRps();
            long numeroRps = 0;
            // For example, "0042" becomes "42", and a non-numeric value becomes "0".
            numeroRps = long.TryParse(nfse.NumeroRPS, out numeroRps) ? numeroRps : 0;
            IdentificacaoRps.Numero = numeroRps.ToString();
            IdentificacaoRps.Serie = nfse.SerieRPS;
            // An RPS type outside the sbyte range of -128 to 127 makes Convert.ToSByte throw
            // before anything is sent.
            IdentificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);
            
            return Gera_NFSePorRPS;
        }

        /// <summary>
        /// The batch status query and the batch RPS query use the same request here, so this
        /// delegates directly.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
