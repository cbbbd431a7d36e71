/*
 * Runs three status lookups for a sent batch or note: by batch protocol, by RPS identification,
 * and by batch situation. Each public method follows the same path. A Gera_ method fills a
 * serializable request from CAD_NFSe, and the request is written to a file in the NFSe_Consulta
 * folder. The file is reloaded, cleaned with SubstituiCaracteresHTML, saved, sent through
 * Transmissao, and deleted once the reply is processed. The two ProcessaRetorno_ methods write the
 * outcome back into the same CAD_NFSe. The situation handler can start further lookups through
 * ConsultaNFSe, so one call may chain into another query for the same note.
 */
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssNet_1_0.Serializacao;
using servico_consultar_lote_rps_envio = Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_consultar_lote_rps_envio;
using servico_consultar_nfse_rps_envio = Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_consultar_nfse_rps_envio;
using servico_consultar_situacao_lote_rps_envio = Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_consultar_situacao_lote_rps_envio;
using System.Xml;
using Jalritor.NFS_e.UtilNfse;
using System.Xml.Serialization;
using Evvavex.Util;

namespace Jalritor.NFS_e.IssNet_1_0
{
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }
        #region Consultar_LoteRPS
        /// <summary>
        /// Consults the batch by protocol; a reply carrying the issued notes is read with the NFSe
        /// parser, any other reply the same way as Consultar_SituacaoLote.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio consultar = Gera_LoteRPS(nfse);

            // The name joins NumeroNota and CodEmpresas with no separator after the prefix, e.g.
            // note 15 of company 3 gives consulta_lote_rps15_3.xml. FileMode.Create overwrites a
            // leftover file of the same name.
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoXml = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            var serializer = new XmlSerializer(typeof(servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio));
            var stream = new FileStream(caminhoXml, FileMode.Create);
            var writer = new StreamWriter(stream, System.Text.Encoding.UTF8);

            // No namespace list is passed here and no text replacement follows, so the xsi and xsd
            // declarations that XmlSerializer adds by default stay in the request.
            serializer.Serialize(stream, consultar);
            stream.Close();

            if (File.Exists(caminhoXml))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(caminhoXml);
                
                // ChildNodes[1] is taken as the root element after the XML declaration. The
                // cleaned document is saved before sending, so the file matches what is
                // transmitted.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
                doc.Save(caminhoXml);

                Transmissao transmissao = new Transmissao(this._servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarLoteRPSEnvio(doc);
                // The reply is routed by a plain text search. Any occurrence of InfNfse, with or
                // without the tc prefix, means notes came back and the reply is parsed as a note
                // reply. Otherwise it is read as a situation reply, which can itself start another
                // lookup.
                if (xmlRetorno.Contains("InfNfse"))
                    ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
                else
                    ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(caminhoXml);
            }
        }

        /// <summary>
        /// The provider is always identified as a CNPJ left-padded with zeros to 14 digits, e.g.
        /// 12345678000 becomes 00012345678000. The municipal registration goes through long
        /// parsing, so a non-numeric value is sent as 0 and leading zeros are dropped, e.g. 00123
        /// becomes 123.
        /// </summary>
        private servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio lote = new servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio();

            servico_consultar_lote_rps_envio.tcIdentificacaoPrestador prestador = lote.Prestador = new servico_consultar_lote_rps_envio.tcIdentificacaoPrestador();
            servico_consultar_lote_rps_envio.tcCpfCnpj cpfCnpj = new servico_consultar_lote_rps_envio.tcCpfCnpj();
            cpfCnpj.ItemElementName = servico_consultar_lote_rps_envio.ItemChoiceType.Cnpj;
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            prestador.CpfCnpj = cpfCnpj;
            long inscricaoMunicipal = 0;
            inscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;
            prestador.InscricaoMunicipal = inscricaoMunicipal.ToString();
            lote.Protocolo = nfse.NumeroProtocolo;

            return lote;
        }
        #endregion

        /// <summary>
        /// Looks the note up by RPS number, series and type. The reply is always read as a note
        /// reply, which throws NFSeCustomException when no InfNfse comes back.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio consultar = Gera_NFSePorRPS(nfse);

            // Example: note 15 of company 3 gives consulta_nfse_por_rps_15_3.xml in NFSe_Consulta.
            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoXml = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            var serializer = new XmlSerializer(typeof(servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio));
            var stream = new FileStream(caminhoXml, FileMode.Create);
            var writer = new StreamWriter(stream, System.Text.Encoding.UTF8);
            
            serializer.Serialize(stream, consultar);
            stream.Close();

            if (File.Exists(caminhoXml))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(caminhoXml);

                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
                doc.Save(caminhoXml);

                Transmissao transmissao = new Transmissao(this._servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(doc);
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                File.Delete(caminhoXml);
            }
        }

        /// <summary>
        /// The note is first set to Processado_Com_Erro with an empty SituacaoInfo, so the caller
        /// sees that state whenever a check below throws. Only a reply containing InfNfse reaches
        /// Processado_Com_Sucesso, and it also stores the whole cleaned reply in RetornoXML.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            // The count check accepts either spelling. When neither is present, the else branch
            // throws instead of leaving the note in a quiet error state.
            if (doc.GetElementsByTagName("InfNfse").Count > 0 || doc.GetElementsByTagName("tc:InfNfse").Count > 0)
            {
                XmlNode nodeInfNFse = XMLHelper.FindNode(doc.ChildNodes, "InfNfse");
                string prefixoTagNfse = string.Empty;
                //Algumas conexões com a receita, envia com a tag tc: na estrutura da NFSe onde rebere o prefixo para buscar nos nós.
                //Caso não exista desta forma, sera buscado sem o prefico.
                if (nodeInfNFse == null)
                {
                    nodeInfNFse = XMLHelper.FindNode(doc.ChildNodes, "tc:InfNfse");
                    prefixoTagNfse = "tc:";
                }

                // If FindNode finds neither spelling, the tomador check and the number update are
                // skipped, but the note still becomes Processado_Com_Sucesso below.
                if (nodeInfNFse != null)
                {
                    // For any client whose Cli_Estado is not EX, the tomador document in the reply
                    // must equal Cli_CPF_CNPJ. A mismatch throws, reporting the RPS number and
                    // series as already used, and leaves the note at Processado_Com_Erro. When
                    // both Cpf and Cnpj are filled, Cnpj wins because it is read second. An empty
                    // or missing document skips the comparison.
                    if (nfse.Cli_Estado != "EX")
                    {
                        XmlNode identificao = XMLHelper.FindNode(nodeInfNFse.ChildNodes, prefixoTagNfse + "IdentificacaoTomador");
                        if (identificao != null)
                        {
                            XmlNode nodeCNPJCPF = XMLHelper.FindNode(identificao.ChildNodes, prefixoTagNfse + "CpfCnpj");
                            if (nodeCNPJCPF != null)
                            {
                                string strCNPJCPF = string.Empty;
                                XmlNode nodeCPF = XMLHelper.FindNode(nodeCNPJCPF.ChildNodes, prefixoTagNfse + "Cpf");
                                if (nodeCPF != null)
                                {
                                    if (!string.IsNullOrEmpty(nodeCPF.InnerText))
                                        strCNPJCPF = nodeCPF.InnerText;
                                }
                                XmlNode nodeCNPJ = XMLHelper.FindNode(nodeCNPJCPF.ChildNodes, prefixoTagNfse + "Cnpj");
                                if (nodeCNPJ != null)
                                {
                                    if (!string.IsNullOrEmpty(nodeCNPJ.InnerText))
                                        strCNPJCPF = nodeCNPJ.InnerText;
                                }
                                if (!string.IsNullOrEmpty(strCNPJCPF))
                                {
                                    if (!strCNPJCPF.Equals(nfse.Cli_CPF_CNPJ))
                                        throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                                }
                            }                            
                        }
                    }
                    // An empty Numero keeps the number already on the note; a non-empty one
                    // replaces NumeroNFSe, which the file name below then uses.
                    string numeroNfse = XMLHelper.FindNode(nodeInfNFse.ChildNodes, prefixoTagNfse + "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNfse))
                        nfse.NumeroNFSe = numeroNfse;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                // These lookups search the whole reply and take the first match, not only the
                // InfNfse node found above.
                if (doc.GetElementsByTagName(prefixoTagNfse + "CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = doc.GetElementsByTagName(prefixoTagNfse + "CodigoVerificacao")[0].InnerText;

                if (doc.GetElementsByTagName(prefixoTagNfse + "OutrasInformacoes").Count > 0)
                {
                    string outras = doc.GetElementsByTagName(prefixoTagNfse + "OutrasInformacoes")[0].InnerText;
                    // The text is appended to MensagemAdicional only when it is not already
                    // contained there, so repeated queries do not duplicate it. The same text is
                    // stored as both OutrasInformacoes and LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outras))
                        nfse.MensagemAdicional += string.Format(" {0}", outras);

                    nfse.OutrasInformacoes = outras;
                    nfse.LinkNfse = outras;
                }

                // Example: NFSe number 987 of company 3 is saved as NFSe_987_3.xml in
                // NFSe_Distribuicao.
                string nomeArquivoNfse = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string caminhoArquivoNfse = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivoNfse;
                string xml_NotaProcessada = string.Empty;
                if (doc.GetElementsByTagName(prefixoTagNfse + "Nfse").Count > 0)
                    xml_NotaProcessada = doc.GetElementsByTagName(prefixoTagNfse + "Nfse").Item(0).OuterXml;
                if (!string.IsNullOrEmpty(xml_NotaProcessada))
                {
                    // From here doc holds only the Nfse element, so the tax lookups below search
                    // that element. When no Nfse element was found, they search the full reply
                    // instead.
                    doc.LoadXml(xml_NotaProcessada);
                    doc.Save(caminhoArquivoNfse);
                }

                if (doc.GetElementsByTagName(prefixoTagNfse + "Aliquota").Count > 0)
                {
                    // Each tax value comes from the first matching element, converted by
                    // RetornaValorDecimal; a missing element leaves the note's field unchanged.
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName(prefixoTagNfse + "Aliquota")[0].InnerText);
                }

                if (doc.GetElementsByTagName(prefixoTagNfse + "ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName(prefixoTagNfse + "ValorIss")[0].InnerText);
                }

                if (doc.GetElementsByTagName(prefixoTagNfse + "BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName(prefixoTagNfse + "BaseCalculo")[0].InnerText);
                }

                if (doc.GetElementsByTagName(prefixoTagNfse + "ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName(prefixoTagNfse + "ValorLiquidoNfse")[0].InnerText);
                }

            }
            else
            {
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!",
                    nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Unlike the batch queries, InscricaoMunicipal is sent as stored rather than reparsed.
        /// NumeroRPS goes through long parsing, so a non-numeric value is sent as 0 and leading
        /// zeros are dropped. Convert.ToSByte throws when TipoRPS cannot be converted to a value
        /// from -128 to 127.
        /// </summary>
        private servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio consultar = new servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio();

            servico_consultar_nfse_rps_envio.tcIdentificacaoPrestador prestador = consultar.Prestador = new servico_consultar_nfse_rps_envio.tcIdentificacaoPrestador();
            servico_consultar_nfse_rps_envio.tcCpfCnpj cpfCnpj = new servico_consultar_nfse_rps_envio.tcCpfCnpj();
            cpfCnpj.ItemElementName = servico_consultar_nfse_rps_envio.ItemChoiceType.Cnpj;
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            prestador.CpfCnpj = cpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            servico_consultar_nfse_rps_envio.tcIdentificacaoRps lote = consultar.IdentificacaoRps = new servico_consultar_nfse_rps_envio.tcIdentificacaoRps();

            long numeroRps = 0;
            numeroRps = long.TryParse(nfse.NumeroRPS, out numeroRps) ? numeroRps : 0;
            lote.Numero = numeroRps.ToString();
            lote.Serie = nfse.SerieRPS;
            lote.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultar;
        }
        #region Consultar_SituacaoLote
        /// <summary>
        /// Same file-and-send flow as the other queries, with the name
        /// consulta_situacao_lote_15_3.xml for note 15 of company 3; the reply always goes to
        /// ProcessaRetorno_SituacaoLote.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            servico_consultar_situacao_lote_rps_envio.ConsultarSituacaoLoteRpsEnvio consultar = Gera_SituacaoLote(nfse);

            string nomeArquivo = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoXml = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            var serializer = new XmlSerializer(typeof(servico_consultar_situacao_lote_rps_envio.ConsultarSituacaoLoteRpsEnvio));
            var stream = new FileStream(caminhoXml, FileMode.Create);
            var writer = new StreamWriter(stream, System.Text.Encoding.UTF8);
            serializer.Serialize(stream, consultar);
            stream.Close();

            if (File.Exists(caminhoXml))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(caminhoXml);

                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
                doc.Save(caminhoXml);

                Transmissao transmissao = new Transmissao(this._servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarSituacaoLoteRpsEnvio(doc);
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(caminhoXml);
            }
        }

        /// <summary>
        /// Maps the first Situacao value from 1 to 5 to a state and a text; any other value, or no
        /// Situacao at all, leaves both unchanged. Values 4 and 5 both set Processado_Com_Sucesso
        /// and start a lookup by RPS through ConsultaNFSe. Codigo elements are handled afterwards
        /// and can override whatever the switch set.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Situacao").Count > 0)
            {
                string situacao = doc.GetElementsByTagName("Situacao")[0].InnerText;
                switch (situacao)
                {
                    case "1":
                        {
                            nfse.SituacaoInfo = "1 - Não Recebido";
                            nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
                            break;
                        }
                    case "2":
                        {
                            nfse.SituacaoInfo = "2 – Não Processado";
                            nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
                            break;
                        }
                    case "3":
                        {
                            nfse.SituacaoInfo = "3 – Processado com Erro";
                            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                            break;
                        }
                    case "4":
                        {
                            nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                            ConsultaNFSe consulta = new ConsultaNFSe();
                            consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                            break;
                        }
                    // For 5, the cancellation is recorded only in SituacaoInfo; Situacao is set to
                    // Processado_Com_Sucesso, the same as case 4.
                    case "5":
                        {
                            nfse.SituacaoInfo = "5 – Nfse cancelada;";
                            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                            ConsultaNFSe consulta = new ConsultaNFSe();
                            consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                            break;
                        }
                }
            }

            // Any Codigo sets Processado_Com_Erro and adds one error line per code. The first line
            // is appended directly to the existing SituacaoInfo; later lines get a newline first.
            // Without any Codigo, a note already at Processado_Com_Erro, whether from case 3 or
            // from its earlier state, instead triggers a new lookup by batch protocol.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                ///Caso foi retornado mais de uma mensagem de erro, serão cocatenadas
                int count = doc.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < count; i++)
                {
                    codigo = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // Correcao is taken by position among all Correcao elements in the reply, and
                    // left empty when there are fewer than i+1 of them.
                    if (doc.GetElementsByTagName("Correcao").Count > i)
                        correcao = doc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // Only the last code read by the loop is tested, so an E92 or E10 earlier in a
                // list of several codes changes nothing.
                if(codigo.Equals("E92")) //NFSe gerada e nao convertida.
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 as the last code turns the result into success, replacing the error
                // lines with the success text, and then runs the lookup by RPS.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
        }

        /// <summary>
        /// Builds the same provider identification as Gera_LoteRPS: the CNPJ padded to 14 digits
        /// and the registration reparsed as a number, so a non-numeric value becomes 0. It also
        /// carries the batch protocol from NumeroProtocolo.
        /// </summary>
        private servico_consultar_situacao_lote_rps_envio.ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            servico_consultar_situacao_lote_rps_envio.ConsultarSituacaoLoteRpsEnvio lote = new servico_consultar_situacao_lote_rps_envio.ConsultarSituacaoLoteRpsEnvio();

            servico_consultar_situacao_lote_rps_envio.tcIdentificacaoPrestador prestador = lote.Prestador = new servico_consultar_situacao_lote_rps_envio.tcIdentificacaoPrestador();
            servico_consultar_situacao_lote_rps_envio.tcCpfCnpj cpfCnpj = new servico_consultar_situacao_lote_rps_envio.tcCpfCnpj();
            cpfCnpj.ItemElementName = servico_consultar_situacao_lote_rps_envio.ItemChoiceType.Cnpj;
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            prestador.CpfCnpj = cpfCnpj;

            lote.Protocolo = nfse.NumeroProtocolo;

            long inscricaoMunicipal = 0;
            inscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;
            prestador.InscricaoMunicipal = inscricaoMunicipal.ToString();

            return lote;
        }

        #endregion
    }
}
