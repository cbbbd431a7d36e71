/*
 * Runs three queries for one CAD_NFSe: batch status by protocol, the whole batch by protocol, and
 * the issued note by RPS. Each public method builds a request object, serializes it to a file in
 * the query folder, reloads and saves it, transmits it with the certificate and the note's
 * tipopAmbiente, hands the reply to a processing method and then deletes the file. Both batch
 * queries share ProcessaRetorno_SituacaoLote, which can start a follow-up query through
 * ConsultaNFSe. The RPS handler fills the note number, verification code, link and tax values and
 * writes the Nfse element to the distribution folder.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.DBSeller_1_0.Serializacao.Servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;


namespace Jalritor.NFS_e.DBSeller_1_0
{
    /// <summary>
    /// Queries of the DBSeller 1.0 service (ABRASF 1.0), built and read like the ABRASF 1.0
    /// siblings': batch status, the batch's invoices and the invoice of an RPS, each sent through
    /// this provider's Transmissao with the environment of the invoice.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {

        }

        /// <summary>
        /// Queries the batch status by the protocol stored in NumeroProtocolo.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarSituacaoLoteRpsEnvio pesquisa = Gera_SituacaoLote(nfse);

            // The file name comes from NumeroNota and CodEmpresas, and FileMode.Create truncates
            // an earlier file of the same name.
            string arquivoGerado = String.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string pathConsulta = path_Arquivos.NFSe_Consulta + @"\" + arquivoGerado;

            XmlSerializer mySerializer = new XmlSerializer(typeof(ConsultarSituacaoLoteRpsEnvio));

            Stream fs = new FileStream(pathConsulta, FileMode.Create);
            StreamWriter writer = new StreamWriter(fs, Encoding.UTF8);

            mySerializer.Serialize(fs, pesquisa);
            // Closing the stream flushes the serialized request before Load reads the same path.
            fs.Close();

            if (System.IO.File.Exists(pathConsulta))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(pathConsulta);

                // Node 1 is the root element, after the XML declaration written by XmlSerializer.
                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                // Saved back so that the file on disk matches the document being sent.
                doc.Save(pathConsulta);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.ConsultarSituacaoLoteRpsEnvio(doc, nfse.tipopAmbiente);

                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                // The file is deleted only after processing returns; if
                // ProcessaRetorno_SituacaoLote throws, the request file stays in the query folder.
                System.IO.File.Delete(pathConsulta);
            }
        }

        /// <summary>
        /// Reads a Situacao code first, then any Codigo messages. Codes 1 to 5 each set
        /// SituacaoInfo and Situacao, and codes 4 and 5 also fetch the note by RPS through
        /// ConsultaNFSe. Any other Situacao value changes nothing here.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Situacao").Count > 0)
            {
                string codigo = doc.GetElementsByTagName("Situacao")[0].InnerText;

                switch (codigo)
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

                        ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                        consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;

                    // Code 5 still marks the note Processado_Com_Sucesso; only SituacaoInfo
                    // records the cancellation.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        ConsultaNFSe consultaNFSe2 = new ConsultaNFSe();
                        consultaNFSe2.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                }
            }
            // Messages are appended to whatever SituacaoInfo already holds, including text set by
            // the switch above. Only entries after the first get a leading newline.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                for (int i = doc.GetElementsByTagName("Codigo").Count, j = 0; j < i; j++)
                {
                    codigo = doc.GetElementsByTagName("Codigo")[j].InnerText;
                    // Expects at least as many Mensagem elements as Codigo elements. Correcao is
                    // checked first and left empty when missing.
                    mensagem = doc.GetElementsByTagName("Mensagem")[j].InnerText;
                    correcao = string.Empty;


                    if (doc.GetElementsByTagName("Correcao").Count > j)
                        correcao = doc.GetElementsByTagName("Correcao")[j].InnerText;

                    if (j > 0) nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);

                }

                // Only the last Codigo of the loop is tested. With E4 then E92, the note becomes
                // Aguardando and the listed errors are replaced by the waiting message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 and E010 are handled like Situacao 4: the note is marked processed and
                // fetched by RPS.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }


            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
        }

        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            ConsultarSituacaoLoteRpsEnvio pesquisa = new ConsultarSituacaoLoteRpsEnvio();

            tcIdentificacaoPrestador prestador = pesquisa.Prestador = new tcIdentificacaoPrestador();
            pesquisa.Protocolo = nfse.NumeroProtocolo;
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscricaom = 0;
            // Registration text that does not parse becomes "0", and leading zeros are dropped, so
            // "00123" is sent as "123".
            inscricaom = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaom) ? inscricaom : 0;
            prestador.InscricaoMunicipal = inscricaom.ToString();
            return pesquisa;
        }

        /// <summary>
        /// Queries the issued note by the RPS number, series and type held in nfse.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio pesquisa = Gera_NFSePorRPS(nfse);

            string arquivoGerado = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string pathConsulta = path_Arquivos.NFSe_Consulta + @"\" + arquivoGerado;

            XmlSerializer mySerializer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));

            Stream fs = new FileStream(pathConsulta, FileMode.Create);
            StreamWriter writer = new StreamWriter(fs, Encoding.UTF8);

            mySerializer.Serialize(fs, pesquisa);
            fs.Close();

            if (System.IO.File.Exists(pathConsulta))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(pathConsulta);

                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                doc.Save(pathConsulta);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.ConsultarNFSeRpsEnvio(doc, nfse.tipopAmbiente);

                ProcessaRetorno_NFSePorRPS(retorno, nfse, path_Arquivos);

                File.Delete(pathConsulta);
            }
        }

        /// <summary>
        /// Starts by marking the note Processado_Com_Erro with empty info. That state remains only
        /// if the method throws, since the InfNfse branch overwrites it and the other branch
        /// throws.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode listaNfse = XMLHelper.FindNode(doc.ChildNodes, "InfNfse");

                if (listaNfse != null)
                {
                    XmlNode nodeTomador = XMLHelper.FindNode(listaNfse.ChildNodes, "IdentificacaoTomador");

                    if (nodeTomador != null)
                    {
                        XmlNode nodeCpfCnpjTomador = XMLHelper.FindNode(nodeTomador.ChildNodes, "CpfCnpj");

                        if (nodeCpfCnpjTomador != null)
                        {
                            string cpfCnpjTomador = string.Empty;

                            // Cnpj is read after Cpf, so a non-empty Cnpj wins when both are
                            // present.
                            XmlNode nodeCpfTomador = XMLHelper.FindNode(nodeCpfCnpjTomador.ChildNodes, "Cpf");
                            if (nodeCpfTomador != null)
                            {
                                if (!String.IsNullOrEmpty(nodeCpfTomador.InnerText))
                                    cpfCnpjTomador = nodeCpfTomador.InnerText;
                            }

                            XmlNode nodeCnpjTomador = XMLHelper.FindNode(nodeCpfCnpjTomador.ChildNodes, "Cnpj");
                            if (nodeCnpjTomador != null)
                            {
                                if (!String.IsNullOrEmpty(nodeCnpjTomador.InnerText))
                                    cpfCnpjTomador = nodeCnpjTomador.InnerText;
                            }

                            if (!String.IsNullOrEmpty(cpfCnpjTomador))
                            {
                                // This is an exact string comparison. A different taker document
                                // means the RPS number already belongs to another note, and the
                                // method throws before changing anything but Situacao and
                                // SituacaoInfo.
                                if (!cpfCnpjTomador.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }

                    }

                    // Expects a Numero under InfNfse; an empty one keeps the NumeroNFSe already
                    // stored.
                    string numeroNFSe = XMLHelper.FindNode(listaNfse.ChildNodes, "Numero").InnerText;

                    if (!String.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;


                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                // The whole cleaned reply is stored, not just the Nfse element.
                nfse.RetornoXML = xmlRetorno;


                if (doc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = doc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (doc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    var url = doc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The link is added to MensagemAdicional only if not already there, so
                    // repeated queries do not repeat it.
                    if (!nfse.MensagemAdicional.Contains(url)) nfse.MensagemAdicional += String.Format(" {0}", url);

                    nfse.OutrasInformacoes = url;
                    nfse.LinkNfse = url;

                }

                // Uses the NumeroNFSe just read, so the distribution file is named after the
                // issued note.
                string arquivoGerado = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);

                string pathDistribuicao = path_Arquivos.NFSe_Distribuicao + @"\" + arquivoGerado;

                string s = String.Empty;

                if (doc.GetElementsByTagName("Nfse").Count > 0)
                    s = doc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!String.IsNullOrEmpty(s))
                {
                    // From here on, doc holds only the Nfse element, so the tax lookups below
                    // search inside it. Without an Nfse element they search the whole reply.
                    doc.LoadXml(s);
                    doc.Save(pathDistribuicao);
                }

                // Each tax value comes from the first matching element and is left unchanged when
                // that element is absent.
                if (doc.GetElementsByTagName("Aliquota").Count > 0)
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("Aliquota")[0].InnerText);

                if (doc.GetElementsByTagName("ValorIss").Count > 0)
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorIss")[0].InnerText);

                if (doc.GetElementsByTagName("BaseCalculo").Count > 0)
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("BaseCalculo")[0].InnerText);

                if (doc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
            }
            else
            {
                // A reply without InfNfse counts as a failure, leaving the note at
                // Processado_Com_Erro.
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio pesquisa = new ConsultarNfseRpsEnvio();

            tcIdentificacaoPrestador prestador = pesquisa.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscricaom = 0;
            inscricaom = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaom) ? inscricaom : 0;
            prestador.InscricaoMunicipal = inscricaom.ToString();

            tcIdentificacaoRps rps = pesquisa.IdentificacaoRps = new tcIdentificacaoRps();
            long numeroRPS = 0;
            // A NumeroRPS of "00042" becomes "42", and text that does not parse becomes "0".
            numeroRPS = long.TryParse(nfse.NumeroRPS, out numeroRPS) ? numeroRPS : 0;
            rps.Numero = numeroRPS.ToString();
            rps.Serie = nfse.SerieRPS;
            // TipoRPS must convert to a signed byte, otherwise Convert.ToSByte throws.
            rps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return pesquisa;
        }

        /// <summary>
        /// Queries the batch by protocol. Its reply goes through ProcessaRetorno_SituacaoLote, the
        /// same handler as the status query.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio pesquisa = Gera_LoteRPS(nfse);

            // For example, NumeroNota 15 and CodEmpresas 2 give consulta_lote_rps15_2.xml.
            string arquivoGerado = String.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string pathConsulta = path_Arquivos.NFSe_Consulta + @"\" + arquivoGerado;

            XmlSerializer mySerializer = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));

            Stream fs = new FileStream(pathConsulta, FileMode.Create);
            StreamWriter writer = new StreamWriter(fs, Encoding.UTF8);

            mySerializer.Serialize(fs, pesquisa);
            fs.Close();

            if (System.IO.File.Exists(pathConsulta))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(pathConsulta);

                TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                doc.Save(pathConsulta);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.ConsultarLoteRPSEnvio(doc, nfse.tipopAmbiente);

                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                File.Delete(pathConsulta);
            }
        }

        /// <summary>
        /// Uses the same issuer handling as Gera_SituacaoLote; only the request type differs.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio pesquisa = new ConsultarLoteRpsEnvio();

            tcIdentificacaoPrestador prestador = pesquisa.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long inscricaom = 0;
            inscricaom = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaom) ? inscricaom : 0;
            prestador.InscricaoMunicipal = inscricaom.ToString();

            pesquisa.Protocolo = nfse.NumeroProtocolo;

            return pesquisa;
        }
    }
}
