/*
 * Queries a municipal NFS-e web service for the status of a submitted RPS batch and for the NFS-e
 * issued from a given RPS, and writes the results back into the CAD_NFSe passed in. Each query
 * builds a request object from the note, serializes it to a temporary file under NFSe_Consulta,
 * reloads and cleans that XML, sends it through Transmissao, parses the reply and deletes the
 * file. Batch results 4 and 5, and error codes E10 or E010, chain into a ConsultaNFSe query by
 * RPS. The by-RPS query also saves the issued note's XML under NFSe_Distribuicao.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Safeweb_2_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Safeweb_2_0
{
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {

        }

        #region Consultar Lote RPS
        /// <summary>
        /// Batch status query: serialize, clean, transmit, then interpret the reply. The request
        /// carries only the provider identification and nfse.NumeroProtocolo, so the batch must
        /// already have a protocol number.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio loteRPS = Gera_LoteRPS(nfse);
            // The file name combines note number and company code, so concurrent queries for
            // different notes or companies use different files; FileMode.Create overwrites any
            // leftover file with the same name.
            string nomeArquivoXML = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoRelatorio = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivoXML;

            //------------------------------SERIALIZAÇÃO DO XML ---------------------------------------------//
            var serializa = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream fs = new FileStream(caminhoRelatorio, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, Encoding.UTF8);
            serializa.Serialize(fs, loteRPS);
            fs.Close();

            //----------------------FLUXO DECISÃO ENVIO OU SOLICITAÇÃO DE SITUAÇÃO DE NOTA DO LOTE ---------------//
            if (File.Exists(caminhoRelatorio))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminhoRelatorio);

                //-----------Substitui Caracteres ---------------//
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // The character substitution works on ChildNodes[1], the root element that follows
                // the XML declaration XmlSerializer writes at index 0; saving persists the cleaned
                // document, and the same in-memory xmlDoc is what gets transmitted.
                xmlDoc.Save(caminhoRelatorio);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                var retornoXml = transmissao.ConsultarLoteRPSEnvio(xmlDoc, nfse);

                // Processing runs before the delete, so if transmission or parsing throws, the
                // temporary request file stays on disk.
                ProcessaRetorno_SituacaoLote(retornoXml, nfse, certificado, path_Arquivos);

                System.IO.File.Delete(caminhoRelatorio);
            }
        }

        /// <summary>
        /// Interprets a batch status reply in three independent passes (Situacao, error list, tax
        /// values); each pass can overwrite Situacao and SituacaoInfo set by an earlier one.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Special characters are stripped before LoadXml so the reply can be parsed.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            if (xmlDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                string situacao = xmlDoc.GetElementsByTagName("Situacao")[0].InnerText;
                // Only the first Situacao element is read; values outside 1 to 5 leave Situacao
                // and SituacaoInfo unchanged.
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
                        // Status 4 means the batch produced a note, so a query by RPS follows to
                        // fetch its details.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        //Consulta a Nota pelo RPS
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // Status 5 maps to the same Processado_Com_Sucesso enum as 4; only
                        // SituacaoInfo records the cancellation.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        //Consulta a Nota pelo RPS e atualiza a situacao
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // Each Codigo is paired by position with the Mensagem at the same index; Correcao is
            // optional and left empty when fewer Correcao elements exist than codes.
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string erro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                int count = xmlDoc.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < count; i++)
                {
                    erro = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i) correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    // Messages are joined with line breaks, appended to whatever SituacaoInfo the
                    // Situacao pass left.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, mensagem, correcao);
                }
                //Consulta situação após gerar RPS
                if (erro.Equals("E92") || erro.Equals("E178"))
                {
                    // Only the last code in the list is tested here and below. Example: codes E92
                    // then E10 leave erro = "E10", so this branch is skipped and the E10 branch
                    // runs. A match replaces the accumulated error text.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //Erro E010 e E10, não tem problemas na consulta da nota
                if (erro.Equals("E10") || erro.Equals("E010"))
                {
                    // E10 or E010 as the last code is treated as a batch that was already
                    // processed successfully, and the note is fetched by RPS.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Consulta a Nota pelo RPS
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            // Tax totals are taken from the first matching element anywhere in the reply, whatever
            // its status; values are converted through ConversorHelper.RetornaValorDecimal.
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

        /// <summary>
        /// Builds the batch query body: provider CPF/CNPJ, numeric municipal registration and
        /// protocol.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio loteRPS = new ConsultarLoteRpsEnvio();
            tcIdentificacaoPrestador prestador = loteRPS.Prestador = new tcIdentificacaoPrestador();
            // The document type is chosen by length: 14 characters gives Cnpj, 11 gives Cpf; any
            // value of 11 characters or fewer is sent as Cpf.
            tcCpfCnpj cpfCnpj = new tcCpfCnpj
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };
            prestador.CpfCnpj = cpfCnpj;
            long inscricaoMunicipal = 0;
            // A registration that does not parse as long (for example "12.345" or empty) is sent
            // as "0"; a valid one loses any leading zeros through the long round trip.
            inscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;
            prestador.InscricaoMunicipal = inscricaoMunicipal.ToString();

            loteRPS.Protocolo = nfse.NumeroProtocolo;

            return loteRPS;
        }
        #endregion

        #region Consultar NFSe por RPS
        /// <summary>
        /// Same file, clean, transmit, delete sequence as the batch query, but for the NFS-e
        /// generated from the note's RPS number, series and type.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var nfsePorRPS = Gera_NFSePorRPS(nfse);
            string nomeArquivoXML = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoRelatorio = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivoXML;

            //------------------------------SERIALIZAÇÃO DO XML ---------------------------------------------//
            var serializa = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream fs = new FileStream(caminhoRelatorio, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, Encoding.UTF8);
            serializa.Serialize(fs, nfsePorRPS);
            fs.Close();

            //----------------------FLUXO DECISÃO ENVIO OU SOLICITAÇÃO DE SITUAÇÃO DE NOTA DO LOTE ---------------//
            if (File.Exists(caminhoRelatorio))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminhoRelatorio);

                //-----------Substitui Caracteres ---------------//
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(caminhoRelatorio);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                var retornoXml = transmissao.ConsultarNFSeRpsEnvio(xmlDoc, nfse);

                // Unlike the batch path, the result handler here can throw NFSeCustomException,
                // which also skips the file delete.
                ProcessaRetorno_NFSePorRPS(retornoXml, nfse, path_Arquivos);

                System.IO.File.Delete(caminhoRelatorio);
            }
        }

        /// <summary>
        /// Starts from Processado_Com_Erro with empty info, so a reply without InfNfse or one that
        /// throws leaves the note marked as failed.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            // A reply containing no InfNfse element is reported as an exception rather than a
            // status.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                #region Verifica se a NFSE foi Emitida para o Cliente
                // Checks that the note found for this RPS was issued to the same customer; Cnpj is
                // read after Cpf, so when both are filled Cnpj wins.
                XmlNode infNfseNode = XMLHelper.FindNode(xmlDoc.ChildNodes, "InfNfse");
                if (infNfseNode != null)
                {
                    XmlNode identificacaoTomadorNode = XMLHelper.FindNode(infNfseNode.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomadorNode != null)
                    {
                        XmlNode cpfCnpjNode = XMLHelper.FindNode(identificacaoTomadorNode.ChildNodes, "CpfCnpj");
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
                                // A different customer document means the RPS number and series
                                // already belong to another note, so processing stops with an
                                // exception naming them.
                                if (!cpfCnpj.Equals(nfse.Cli_CPF_CNPJ)) throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }
                    //Busca número da NFSe
                    string numeroNFSe = XMLHelper.FindNode(infNfseNode.ChildNodes, "Numero").InnerText;
                    // An empty Numero keeps the NFS-e number the note already had.
                    if (!string.IsNullOrEmpty(numeroNFSe)) nfse.NumeroNFSe = numeroNFSe;
                }
                #endregion

                // Success is set only after the customer check passes; the raw cleaned reply is
                // kept in RetornoXML.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                nfse.RetornoXML = xmlRetorno;

                if (xmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    var outrasInformacoes = xmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The Contains check keeps repeated queries from appending the same text to
                    // MensagemAdicional twice; the same text is also stored as OutrasInformacoes
                    // and LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes)) nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);
                    nfse.OutrasInformacoes = outrasInformacoes;
                    nfse.LinkNfse = outrasInformacoes;
                }

                //Salvar a NFSe gerada dentro do XML
                string nomeArquivoXML = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // The file name uses NumeroNFSe, which the step above may have just filled from
                // the reply.
                string caminhoArquivoXML = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivoXML;

                string nfseXML = string.Empty;
                if (xmlDoc.GetElementsByTagName("Nfse").Count > 0) nfseXML = xmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;
                if (!string.IsNullOrEmpty(nfseXML))
                {
                    // After this reload xmlDoc holds only the Nfse element, so the tax lookups
                    // below read from that subtree; if no Nfse element exists, they read the whole
                    // reply and no file is saved.
                    xmlDoc.LoadXml(nfseXML);
                    xmlDoc.Save(caminhoArquivoXML);
                }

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
            else
            {
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Builds the by-RPS query body: provider identification plus the RPS number, series and
        /// type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio nsfePorRPS = new ConsultarNfseRpsEnvio();
            tcIdentificacaoPrestador prestador = nsfePorRPS.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj cpfCnpj = new tcCpfCnpj
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };
            prestador.CpfCnpj = cpfCnpj;
            // Here the municipal registration is sent as stored, without the numeric parsing used
            // for the batch query.
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            //Nfse do Rps
            tcIdentificacaoRps nfseRPS = nsfePorRPS.IdentificacaoRps = new tcIdentificacaoRps();
            long numeroRPS = 0;
            // A non-numeric RPS number is sent as "0"; leading zeros are dropped, for example
            // "00042" becomes "42".
            numeroRPS = long.TryParse(nfse.NumeroRPS, out numeroRPS) ? numeroRPS : 0;
            nfseRPS.Numero = numeroRPS.ToString();
            nfseRPS.Serie = nfse.SerieRPS;
            // TipoRPS must convert to a value in -128..127, or Convert.ToSByte throws.
            nfseRPS.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return nsfePorRPS;
        }
        #endregion

        /// <summary>
        /// Batch status is answered by the same batch query, with the same chaining into a query by
        /// RPS.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
