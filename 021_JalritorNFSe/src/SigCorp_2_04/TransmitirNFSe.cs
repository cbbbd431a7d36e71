/*
 * Builds a single-RPS request from a CAD_NFSe record, serializes it to a lot file, signs the
 * InfDeclaracaoPrestacaoServico element with the given certificate, sends it through Transmissao
 * and writes the parsed reply back into that same CAD_NFSe. Transmitir_NFSe drives the path:
 * GeraLoteNFSe builds the request through Gerar_ListaNFSe_tcRps, then Gerar_Servico,
 * Gerar_Prestador and Gerar_Tomador, each hanging its part on the shared
 * tcInfDeclaracaoPrestacaoServico. The four-argument ProcessaRetorno then reads the GerarNfse
 * reply. A second family (GeraLote, Gerar_tcLoteRps, Gerar_Lista_tcRps and the three-argument
 * ProcessaRetorno) builds an EnviarLoteRpsSincronoEnvio lot and reads a RecepcionarLoteRpsSincrono
 * reply instead. Builders and parsers both mutate the CAD_NFSe passed in (NumeroRPS, NumeroLote,
 * status, numbers and amounts), so callers see most results through that object rather than
 * through return values.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.SigCorp_2_04.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.SigCorp_2_04
{
    /// <summary>
    /// Provider-specific transmitter; the Transmissao it creates is built from the inherited
    /// _servicoNfse, which is the service configuration handed to the base constructor.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        #region Constructors

        /// <summary>
        /// Only forwards the service configuration to the base class; this class keeps no state of
        /// its own.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {
        }

        #endregion

        #region Methods

        /// <summary>
        /// The order matters: serialize, reload, strip text, sign, save, then send. Any change to
        /// the XML after signing would break the signature digest, so all text edits must stay
        /// before Assinar. The lot file name uses NumeroNota and CodEmpresas, e.g. note 15 of
        /// company 3 gives nfse_lote_15_3.xml, and FileMode.Create overwrites it on a resend.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The returned GerarNfseEnvio already carries the RPS, service, provider and taker
            // data, and nfse.NumeroRPS has been normalized as a side effect.
            GerarNfseEnvio LoteNFSeNEW = GeraLoteNFSe(nfse);
            string nomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            //Salvar XML de Distribuição Lote
            string caminhoArquivoXml = path_Arquivos.NFSe_Lote + @"\" + nomeArquivo;
            // XmlSerializer writes straight to the file stream.
            XmlSerializer Serializer = new XmlSerializer(typeof(GerarNfseEnvio));
            Stream Stream = new FileStream(caminhoArquivoXml, FileMode.Create);
            StreamWriter writer = new StreamWriter(Stream, Encoding.UTF8);

            Serializer.Serialize(Stream, LoteNFSeNEW);
            // Closing flushes and releases the file so XmlDocument.Load below can open it; loading
            // before this could read a partial or locked file.
            Stream.Close();

            //Adiciona assinatura
            if (File.Exists(caminhoArquivoXml))
            {
                // Whitespace is not preserved on load, so the indentation written by the
                // serializer is dropped before signing.
                XmlDocument xmlPath = new XmlDocument();
                xmlPath.PreserveWhitespace = false;
                xmlPath.Load(caminhoArquivoXml);
                // Assigning InnerXml reparses the document, so each Replace works on the
                // serialized text; the match is literal and only removes the exact declaration
                // string.
                xmlPath.InnerXml = xmlPath.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                // Drops the xsd/xsi namespace declarations that XmlSerializer adds by default; the
                // attribute order and spacing must match exactly for the Replace to take effect.
                xmlPath.InnerXml = xmlPath.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // Applies the character substitution to the children of the document's first node,
                // before signing so the signed text equals the text sent.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlPath.ChildNodes[0].ChildNodes);

                // Name of the element to sign; the signer locates it through its "Id" attribute,
                // which Gerar_ListaNFSe_tcRps set to "R" plus the RPS number.
                List<string> idCapturaSinal = new List<string>() { "InfDeclaracaoPrestacaoServico" };
                // The signer is set up for the lot-sending service type; the third argument is
                // passed as null.
                AssinarNFSe assinador = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Signing returns the document to use from here on, and it is saved over the lot
                // file so the file on disk matches what is transmitted.
                xmlPath = assinador.Assinar(xmlPath, idCapturaSinal, "Id");
                xmlPath.Save(caminhoArquivoXml);

                //Transmissão
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The raw reply string is handed to the synchronous parser together with the
                // output folders, since that parser may also save the returned NFS-e.
                string retorno = transmissao.EnviarGerarNfse(xmlPath);
                ProcessaRetorno(retorno, nfse, certificado, path_Arquivos);
            }
        }

        /// <summary>
        /// Processa retorno para Síncrono
        /// </summary>
        /// <param name="xmlRetorno"></param>
        /// <param name="nfse"></param>
        /// <param name="path_Arquivos"></param>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            // The reply is an envelope whose GerarNfseResult element carries the real response XML
            // as text, so it is loaded twice: first the envelope, then that inner text. If
            // GerarNfseResult is absent the indexer returns null and InnerText throws a
            // NullReferenceException.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument retorno = new XmlDocument();
            retorno.LoadXml(xmlRetorno);
            retorno.LoadXml(retorno.GetElementsByTagName("GerarNfseResult")[0].InnerText);

            //verifica se foi retornado o numero do protocolo
            if (retorno.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = retorno.GetElementsByTagName("Protocolo")[0].InnerText;

            //verifica se foi retornado a data de recebimento
            if (retorno.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(retorno.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default; the Codigo and InfNfse blocks below overwrite it, so the
            // final status depends on which tags the reply contains.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //verifica na tag Codigo
            if (retorno.GetElementsByTagName("Codigo").Count > 0)
            {
                // Any Codigo element marks the note as Inconformidade unless an E10/E010 or E92
                // code changes it below.
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string erro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                // Mensagem and Correcao are paired with Codigo by the same index, assuming they
                // appear in matching order. For example, with two Codigo and one Correcao, the
                // second error gets an empty correction because the indexer returns null.
                for (int i = 0, count = retorno.GetElementsByTagName("Codigo").Count; i < count; i++)
                {
                    erro = retorno.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = string.Empty;
                    if (retorno.GetElementsByTagName("Mensagem").Count > 0 && retorno.GetElementsByTagName("Mensagem")[i] != null)
                        mensagem = retorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (retorno.GetElementsByTagName("Correcao").Count > 0 && retorno.GetElementsByTagName("Correcao")[i] != null)
                        correcao = retorno.GetElementsByTagName("Correcao")[i].InnerText;
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    // Each error line is appended to whatever SituacaoInfo already held, separated
                    // by new lines, e.g. "Erro:E4 | Mensagem:... | Correção:...".
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, mensagem, correcao);

                    //E10 - RPS já convertido em NFS-e 
                    if (erro.Equals("E10") || erro.Equals("E010"))
                    {
                        // E10/E010 replaces the accumulated text and status, then queries the
                        // NFS-e by RPS so its data is filled in. Later loop iterations still
                        // append their errors after this text, but they do not reset the status.
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        //Consultar a NFSe			        		
                        ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                        consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }

                //Verifica se foi retornado de forma assíncrona
                if (erro.Equals("E92"))
                {
                    // Checked after the loop, so only the last code decides: E92 as the final code
                    // turns the result into Aguardando with a fixed message.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
            }

            //verifica na tag InfNfse
            if (retorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                //busca pelo nó da NFSe
                XmlNode noNfse = XMLHelper.FindNode(retorno.ChildNodes, "InfNfse");
                // When the InfNfse node is not found, the taker check and the number lookup are
                // skipped, but the status is still set to success below.
                if (noNfse != null)
                {
                    // Cross-checks the taker identification returned in the NFS-e against the one
                    // sent.
                    XmlNode noTomador = XMLHelper.FindNode(noNfse.ChildNodes, "IdentificacaoTomador");
                    if (noTomador != null)
                    {
                        XmlNode noCpfCnpj = XMLHelper.FindNode(noTomador.ChildNodes, "CpfCnpj");
                        if (noCpfCnpj != null)
                        {
                            // If the reply carries a taker CPF/CNPJ that is not exactly equal as a
                            // string to nfse.Cli_CPF_CNPJ, the reply is treated as a note
                            // belonging to another RPS and an NFSeCustomException reports the RPS
                            // number and series as already used.
                            string cpfCnpj = string.Empty;

                            XmlNode noCpf = XMLHelper.FindNode(noCpfCnpj.ChildNodes, "Cpf");
                            if (noCpf != null)
                                if (!string.IsNullOrEmpty(noCpf.InnerText))
                                    cpfCnpj = noCpf.InnerText;

                            // Read after Cpf, so a non-empty Cnpj overrides a Cpf when both are
                            // present.
                            XmlNode noCnpj = XMLHelper.FindNode(noCpfCnpj.ChildNodes, "Cnpj");
                            if (noCnpj != null)
                                if (!string.IsNullOrEmpty(noCnpj.InnerText))
                                    cpfCnpj = noCnpj.InnerText;

                            //caso tenha retornado cpf/cnpj na NFSe faz a validação 
                            //caso o tomador seja cpf, retornando cnpj na NFSe está errado no xml de envio
                            if (!string.IsNullOrEmpty(cpfCnpj))
                                if (!cpfCnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                        }
                    }

                    //busca pelo no Numero da NFSe
                    string numero = XMLHelper.FindNode(noNfse.ChildNodes, "Numero").InnerText;
                    //preenche o valor caso tenha retornado no xml
                    if (!string.IsNullOrEmpty(numero))
                        nfse.NumeroNFSe = numero;
                }

                // A returned InfNfse forces success and its fixed message, even if an error code
                // was processed above.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // Stores the whole cleaned envelope text, not only the inner result.
                nfse.RetornoXML = xmlRetorno;

                //codigo Verificacao
                if (retorno.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = retorno.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                //caso não tenha retornado o numero do protocolo pega o codigo de verificação da NFSe
                if (string.IsNullOrEmpty(nfse.NumeroProtocolo))
                    nfse.NumeroProtocolo = nfse.Codigo_Verificacao;

                //outras informações
                if (retorno.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    // Only the first OutrasInformacoes element is used.
                    string infNfse = retorno.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    
                    //adiciona na mensagem adicional SOMENTE se não existir, porque o método de validação de NFSe soma de novo aqui. Dessa forma pode falhar na terceira validação. 
                    if (!nfse.MensagemAdicional.Contains(infNfse))
                        nfse.MensagemAdicional += string.Format(" {0}", infNfse);
                    //se for saga comum o retorno contem informações extras com a URL da NFSe legal tem que adicionar em outras informações
                    nfse.OutrasInformacoes = infNfse;
                    // The same text is stored both as the other information and as the link.
                    nfse.LinkNfse = infNfse;
                }

                //recupera XML da NFSe já assinado pela prefeitura
                string outrosNFSe_Distribuicao = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // The signed NFS-e copy goes to the distribution folder, named with NumeroNFSe and
                // CodEmpresas, e.g. NFSe_120_3.xml; NumeroNFSe is whatever value was set above or
                // was already on the record.
                string caminhoXML_ProximoNFSe = path_Arquivos.NFSe_Distribuicao + @"\" + outrosNFSe_Distribuicao;
                string Nfse = string.Empty;
                // Takes the outer XML of the first Nfse element, which the comment above describes
                // as already signed by the city.
                if (retorno.GetElementsByTagName("Nfse").Count > 0)
                    Nfse = retorno.GetElementsByTagName("Nfse").Item(0).OuterXml;
                if (!string.IsNullOrEmpty(Nfse))
                {
                    // Reloading retorno with only the Nfse fragment means the tax lookups below
                    // search inside that fragment; when there is no Nfse they search the whole
                    // reply.
                    retorno.LoadXml(Nfse);
                    retorno.Save(caminhoXML_ProximoNFSe);
                }

                //configurações do imposto
                if (retorno.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Each of the four tax values takes the first matching element and is
                    // converted by ConversorHelper.RetornaValorDecimal.
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(retorno.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                // ISS amount, read the same way as the rate.
                if (retorno.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(retorno.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                // Calculation base, read the same way.
                if (retorno.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(retorno.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                // Net value of the NFS-e, read the same way.
                if (retorno.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(retorno.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
        }

        /// <summary>
        /// Processa o retorno de forma assíncrona
        /// </summary>
        /// <param name="xmlRetorno"></param>
        /// <param name="nfse"></param>
        /// <param name="certificado"></param>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Same envelope unwrapping as the synchronous parser, but the payload is the text of
            // RecepcionarLoteRpsSincronoResult.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument retorno = new XmlDocument();
            retorno.LoadXml(xmlRetorno);
            retorno.LoadXml(retorno.GetElementsByTagName("RecepcionarLoteRpsSincronoResult")[0].InnerText);

            //verifica se foi retornado o numero do protocolo
            if (retorno.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = retorno.GetElementsByTagName("Protocolo")[0].InnerText;

            //verifica se foi retornado a data de recebimento
            if (retorno.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(retorno.GetElementsByTagName("DataRecebimento")[0].InnerText);
            // Success is the default unless a Codigo or InfNfse block below changes it.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //verifica na tag Codigo
            if (retorno.GetElementsByTagName("Codigo").Count > 0)
            {
                // Any Codigo marks Inconformidade before the final code is inspected.
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string erro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                // Unlike the synchronous parser, this loop needs at least as many Mensagem
                // elements as Codigo; a missing one makes the indexer return null and InnerText
                // throw.
                for (int i = 0, count = retorno.GetElementsByTagName("Codigo").Count; i < count; i++)
                {
                    erro = retorno.GetElementsByTagName("Codigo")[i].InnerText;
                    // Mensagem is read without a guard, so its elements must be present in the
                    // same order as Codigo.
                    mensagem = retorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // Correcao is optional and guarded by count, e.g. with three codes and one
                    // correction, only the first line gets a correction.
                    if (retorno.GetElementsByTagName("Correcao").Count > i)
                        correcao = retorno.GetElementsByTagName("Correcao")[i].InnerText;
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    // Lines are appended to the existing SituacaoInfo, one per code.
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, mensagem, correcao);
                }

                //Verifica se foi retornado de forma assíncrona
                if (erro.Equals("E92"))
                {
                    // Only the last code is checked, and only after all error lines are collected.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //E10 - RPS já convertido em NFS-e 
                if (erro.Equals("E10") || erro.Equals("E010"))
                {
                    // E10/E010 as the last code overrides the error text and queries the NFS-e by
                    // RPS.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Consultar a NFSe			        		
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    // The query fills the NFS-e data on the record.
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            //verifica na tag InfNfse
            if (retorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                // In this variant a returned InfNfse is not parsed here; the NFS-e is fetched
                // again through the RPS query.
                ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// Gerar_ListaNFSe_tcRps must run first because it creates the Rps on the envelope and
        /// returns the InfDeclaracaoPrestacaoServico that the next three builders fill.
        /// </summary>
        private GerarNfseEnvio GeraLoteNFSe(CAD_NFSe nfse)
        {
            // Root object of the signed request; it holds one RPS with no lot wrapper.
            GerarNfseEnvio enviarLoteRpsNFSeNEW = new GerarNfseEnvio();
            // Besides building the structure, this call rewrites nfse.NumeroRPS to its normalized
            // integer form.
            tcInfDeclaracaoPrestacaoServico inDeclaracaoPrestacaoServico = Gerar_ListaNFSe_tcRps(enviarLoteRpsNFSeNEW, nfse);
            Gerar_Servico(inDeclaracaoPrestacaoServico, nfse);
            Gerar_Prestador(inDeclaracaoPrestacaoServico, nfse);
            Gerar_Tomador(inDeclaracaoPrestacaoServico, nfse);
            return enviarLoteRpsNFSeNEW;
        }

        /// <summary>
        /// Método para geração de lote de RPS normalmente apenas 1 vez
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private EnviarLoteRpsSincronoEnvio GeraLote(CAD_NFSe nfse)
        {
            // Lot version of the builder: Gerar_tcLoteRps must run before Gerar_Lista_tcRps, which
            // writes the one-element ListaRps into the lot it returns.
            EnviarLoteRpsSincronoEnvio enviarLoteRpsNFSeNEW = new EnviarLoteRpsSincronoEnvio();
            tcLoteRps tcLoteRps = Gerar_tcLoteRps(enviarLoteRpsNFSeNEW, nfse);
            tcInfDeclaracaoPrestacaoServico inDeclaracaoPrestacaoServico = Gerar_Lista_tcRps(tcLoteRps, nfse);
            Gerar_Servico(inDeclaracaoPrestacaoServico, nfse);
            Gerar_Prestador(inDeclaracaoPrestacaoServico, nfse);
            Gerar_Tomador(inDeclaracaoPrestacaoServico, nfse);
            return enviarLoteRpsNFSeNEW;
        }

        /// <summary>
        /// Configura tag InfDeclaracaoPrestacaoServico
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private tcInfDeclaracaoPrestacaoServico Gerar_tcInfDec(GerarNfseEnvio gerarNfseEnvios, CAD_NFSe nfse)
        {
            // Variant of Gerar_ListaNFSe_tcRps that also requires series "RPI" and stamps
            // Competencia with a separate DateTime.Now call. The RPS number goes through
            // ConversorHelper.Int, so if that returns 42 for "0042", the Id becomes "R42" and
            // NumeroRPS is written back as "42".
            int numeroRps = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);
            // Assigning in one expression links the new declaration to the envelope and keeps a
            // local handle for filling it.
            tcDeclaracaoPrestacaoServico tcDeclaracaoPrestacaoServico = gerarNfseEnvios.Rps = new tcDeclaracaoPrestacaoServico();
            tcInfDeclaracaoPrestacaoServico inDeclaracaoPrestacaoServico = tcDeclaracaoPrestacaoServico.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            // This Id is the value the signer looks up to sign InfDeclaracaoPrestacaoServico.
            inDeclaracaoPrestacaoServico.Id = string.Format("R{0}", numeroRps.ToString());

            // The nested Rps carries the identification, issue date and status.
            tcInfRps tcInfRps = inDeclaracaoPrestacaoServico.Rps = new tcInfRps();
            int tipo = 1;
            // A non-numeric TipoRPS falls back to 1; values outside the sbyte range make
            // Convert.ToSByte throw an OverflowException.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            // The comparison is exact and case-sensitive, so "rpi" or "RPI " is rejected.
            if (!nfse.SerieRPS.Equals("RPI"))
                throw new NFSeCustomException("Série informada é inválida. Para esse provedor a série da NFSe deve ser igual a [RPI].");
            tcInfRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRps.ToString(),
                Serie = nfse.SerieRPS,
                Tipo = Convert.ToSByte(tipo),
            };
            //retornar o numero do RPS para a NFSe atualizar dados na tela
            nfse.NumeroRPS = numeroRps.ToString();
            // The issue date is the moment of building, not a date taken from the record.
            tcInfRps.DataEmissao = DateTime.Now;

            //Tag RegimeEspecialTributacao
            //1 - Microempresa Municipal;
            //2 - Estimativa;
            //3 - Sociedade de Profissionais;
            //4 - Cooperativa;
            //5 - MEI - Simples Nacional;
            //6 - ME EPP - Simples Nacional.		
            inDeclaracaoPrestacaoServico.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            //serializar tag se houver informação
            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                inDeclaracaoPrestacaoServico.RegimeEspecialTributacaoSpecified = true;
            // A non-numeric Emi_OptanteSimplesNacional falls back to 2.
            int optanteSimples = 2;
            optanteSimples = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimples) ? optanteSimples : 2;
            inDeclaracaoPrestacaoServico.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);
            // The incentive flag is converted straight to sbyte with no default.
            inDeclaracaoPrestacaoServico.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            // A second DateTime.Now, so it can differ slightly from DataEmissao.
            inDeclaracaoPrestacaoServico.Competencia = DateTime.Now;
            // Status is always 1 for a newly generated RPS.
            tcInfRps.Status = 1;
            return inDeclaracaoPrestacaoServico;
        }

        /// <summary>
        /// Fills the lot header of an EnviarLoteRpsSincronoEnvio. The Id is "L" plus the lot
        /// number, e.g. "L7" for NumeroLote "7", and the version string is fixed at 2.04.
        /// </summary>
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsSincronoEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            // The lot is created on the envelope, and its reference is returned so the RPS list
            // can be attached to it.
            enviarLoteRps.LoteRps = new tcLoteRps();
            string numeroLote = nfse.NumeroLote;
            nfse.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numeroLote.ToString();
            // Schema version declared on the lot.
            enviarLoteRps.LoteRps.versao = "2.04";
            // The provider identifier is always tagged as a CNPJ, whatever its length.
            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.Prestador = new tcPrestador();
            enviarLoteRps.LoteRps.Prestador.CpfCnpj = tcCpfCnpj;
            enviarLoteRps.LoteRps.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            //Atribui a quantidade de RPS enviado por lote
            enviarLoteRps.LoteRps.QuantidadeRps = 1;
            // QuantidadeRps is 1 to match the single-element ListaRps that Gerar_Lista_tcRps
            // creates.
            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Builder used by GeraLoteNFSe; it accepts any series and sets Competencia equal to
        /// DataEmissao so both carry the same instant.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_ListaNFSe_tcRps(GerarNfseEnvio gerarNfseEnvios, CAD_NFSe nfse)
        {
            // Same number normalization as in the other RPS builders; the normalized text is
            // written back to the record below.
            int numeroRps = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);
            // The RPS sits directly on the GerarNfseEnvio, with no lot list.
            tcDeclaracaoPrestacaoServico tcDeclaracaoPrestacaoServico = gerarNfseEnvios.Rps = new tcDeclaracaoPrestacaoServico();
            tcInfDeclaracaoPrestacaoServico inDeclaracaoPrestacaoServico = tcDeclaracaoPrestacaoServico.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            // The Id attribute that Transmitir_NFSe references when signing.
            inDeclaracaoPrestacaoServico.Id = string.Format("R{0}", numeroRps.ToString());

            // The Rps sub-element receives identification, date and status.
            tcInfRps tcInfRps = inDeclaracaoPrestacaoServico.Rps = new tcInfRps();
            string serie = nfse.SerieRPS;
            int tipo = 1;
            // Falls back to type 1 when TipoRPS does not parse.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            tcInfRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRps.ToString(),
                Serie = serie,
                Tipo = Convert.ToSByte(tipo),
            };
            //retornar o numero do RPS para a NFSe atualizar dados na tela
            nfse.NumeroRPS = numeroRps.ToString();
            // Issue date taken at build time.
            tcInfRps.DataEmissao = DateTime.Now;

            //Tag RegimeEspecialTributacao
            //1 - Microempresa Municipal;
            //2 - Estimativa;
            //3 - Sociedade de Profissionais;
            //4 - Cooperativa;
            //5 - MEI - Simples Nacional;
            //6 - ME EPP - Simples Nacional.		
            inDeclaracaoPrestacaoServico.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            //serializar tag se houver informação
            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                inDeclaracaoPrestacaoServico.RegimeEspecialTributacaoSpecified = true;
            // Default of 2 when the record value is not numeric.
            int optanteSimples = 2;
            optanteSimples = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimples) ? optanteSimples : 2;
            inDeclaracaoPrestacaoServico.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);
            // Converted directly; there is no fallback here.
            inDeclaracaoPrestacaoServico.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            // Reuses DataEmissao so competence and issue date match exactly.
            inDeclaracaoPrestacaoServico.Competencia = tcInfRps.DataEmissao;
            // New RPS status.
            tcInfRps.Status = 1;
            return inDeclaracaoPrestacaoServico;
        }

        /// <summary>
        /// Configura tag InfDeclaracaoPrestacaoServico normal (diferente da NFSe)
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            //criar estrutura rps
            int numeroRps = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);
            // The lot always holds exactly one RPS, in line with QuantidadeRps = 1.
            tcDeclaracaoPrestacaoServico[] ListaRps = loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];
            tcDeclaracaoPrestacaoServico tcDeclaracaoPrestacaoServico = new tcDeclaracaoPrestacaoServico();
            // The declaration is placed in the array before it is filled; the filling works on
            // that same instance.
            ListaRps[0] = tcDeclaracaoPrestacaoServico;
            // The "R"-prefixed Id follows the same rule as in the single-RPS builder.
            tcInfDeclaracaoPrestacaoServico infDps = tcDeclaracaoPrestacaoServico.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            infDps.Id = string.Format("R{0}", numeroRps.ToString());
            // Rps identification block, built in the same way as in the other builders.
            tcInfRps infRps = infDps.Rps = new tcInfRps();
            string serie = nfse.SerieRPS;
            int tipo = 1;
            // Type falls back to 1 when parsing fails.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            infRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRps.ToString(),
                Serie = serie,
                Tipo = Convert.ToSByte(tipo),
            };
            //retornar o numero do RPS para a NFSe atualizar dados na tela
            nfse.NumeroRPS = numeroRps.ToString();
            // Issue date is the build time.
            infRps.DataEmissao = DateTime.Now;

            //Tag RegimeEspecialTributacao
            //1 - Microempresa Municipal;
            //2 - Estimativa;
            //3 - Sociedade de Profissionais;
            //4 - Cooperativa;
            //5 - MEI - Simples Nacional;
            //6 - ME EPP - Simples Nacional.
            infDps.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            //serializar tag se houver informação
            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;
            // Defaults to 2 when not numeric.
            int optanteSimples = 2;
            optanteSimples = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimples) ? optanteSimples : 2;
            infDps.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);
            // Converted directly to sbyte.
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            // Competence equals the issue date.
            infDps.Competencia = infRps.DataEmissao;
            // New RPS status.
            infRps.Status = 1;
            return infDps;
        }

        /// <summary>
        /// Configura tag servico
        /// </summary>
        /// <param name="infDps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            // Each amount is rounded to two decimals by formatting with "0.00" and parsing back
            // under the same culture, e.g. 10.456 becomes 10.46. The *Specified flags decide which
            // optional elements XmlSerializer emits.
            tcDadosServico tcDadosServico = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico tcValoresDeclaracaoServico = tcDadosServico.Valores = new tcValoresDeclaracaoServico();
            // The service total is always emitted.
            tcValoresDeclaracaoServico.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            tcValoresDeclaracaoServico.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Deductions are emitted only when positive.
            tcValoresDeclaracaoServico.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
            //Valores retidos
            tcValoresDeclaracaoServico.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            // PIS, COFINS, INSS, IR and CSLL are always emitted, even when zero.
            tcValoresDeclaracaoServico.ValorPisSpecified = true;
            tcValoresDeclaracaoServico.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            tcValoresDeclaracaoServico.ValorCofinsSpecified = true;
            tcValoresDeclaracaoServico.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            tcValoresDeclaracaoServico.ValorInssSpecified = true;
            tcValoresDeclaracaoServico.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            tcValoresDeclaracaoServico.ValorIrSpecified = true;
            tcValoresDeclaracaoServico.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            tcValoresDeclaracaoServico.ValorCsllSpecified = true;
            tcValoresDeclaracaoServico.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // The flag reads the already rounded value, so 0.004 rounds to 0 and the element is
            // omitted.
            tcValoresDeclaracaoServico.OutrasRetencoesSpecified = tcValoresDeclaracaoServico.OutrasRetencoes > 0 ? true : false;
            // "T" (any case) selects 1; any other value selects 2.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                //1 - Sim
                tcDadosServico.ResponsavelRetencao = 1;
            }
            else
            {
                //2 - Não
                tcDadosServico.ResponsavelRetencao = 2;
            }
            // The withholding responsible is serialized only when ISSQN_Retido is positive, so the
            // value chosen above is otherwise not sent.
            tcDadosServico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
            // The service city is the provider's city.
            tcDadosServico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            tcDadosServico.CodigoPais = "1058";
            // "D" (any case) uses the provider's city as the place of incidence; any other value
            // uses CodCidadeIBGEIncidenciaISSQN.
            tcDadosServico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            tcDadosServico.MunicipioIncidenciaSpecified = true;
            // ISS withheld: 1 when ISSQN_Retido is positive, otherwise 2.
            tcDadosServico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            tcValoresDeclaracaoServico.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            // The rate is rounded to two decimals like the amounts.
            tcValoresDeclaracaoServico.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            tcValoresDeclaracaoServico.ValorIssSpecified = true;
            tcValoresDeclaracaoServico.AliquotaSpecified = true;
            // The unconditional discount is always emitted.
            tcValoresDeclaracaoServico.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            tcValoresDeclaracaoServico.DescontoIncondicionadoSpecified = true;
            // The conditional discount is always sent as zero.
            tcValoresDeclaracaoServico.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            tcValoresDeclaracaoServico.DescontoCondicionadoSpecified = true;
            //Valida Cod Serviço
            if (!nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formado inválido. Exemplo: 00.00");

            // Strips the dots and prefixes "Item", e.g. "14.01" becomes "Item1401". The name must
            // exist in tsItemListaServico, otherwise a plain Exception is thrown.
            string itemListaServico = string.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));
            if (!Enum.IsDefined(typeof(tsItemListaServico), itemListaServico)) throw new Exception("Lista de serviço inválida!");
            tcDadosServico.ItemListaServico = (tsItemListaServico)(Enum.Parse(typeof(tsItemListaServico), itemListaServico));

            // CNAE is sent only when it parses to a positive integer; otherwise the element is
            // left unspecified.
            int cnae = 0;
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    tcDadosServico.CodigoCnae = cnae;
                    tcDadosServico.CodigoCnaeSpecified = true;
                }
            }

            // The municipal taxation code is set only when non-empty.
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                tcDadosServico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }
            // The description text comes from MontarDescricaoProdutosHelper with false as its
            // second argument.
            tcDadosServico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            // The nature of operation is mandatory here because it supplies ExigibilidadeISS.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            // A non-numeric nature of operation falls back to 1, which the list below gives as
            // "Exigível".
            int exigibilidadeISS = 1;
            exigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out exigibilidadeISS) ? exigibilidadeISS : 1;
            /*
            1 – Exigível
            2 – Não incidência
            3 – Isenção
            4 – Exportação
            5 – Imunidade
            6 – Exigibilidade Suspensa por Decisão Judicial
            7 – Exigibilidade Suspensa por Procedimento Administrativo			 
            */
            tcDadosServico.ExigibilidadeISS = Convert.ToSByte(exigibilidadeISS);
            // The return value is not used by the two callers shown; they rely on infDps.Servico.
            return tcDadosServico;
        }

        /// <summary>
        /// Configura tag Prestador
        /// </summary>
        /// <param name="infDps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            // The provider block repeats the identification used in the lot header; it is always
            // tagged as CNPJ.
            tcIdentificacaoPrestador tcIdentificacaoPrestador = infDps.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            tcIdentificacaoPrestador.CpfCnpj = tcCpfCnpj;
            tcIdentificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            return tcIdentificacaoPrestador;
        }

        /// <summary>
        /// Configura tag TomadorServico
        /// </summary>
        /// <param name="infDps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            // Taker block. Identification is included only when Cli_CPF_CNPJ is non-empty, and the
            // element type is chosen by length: more than 11 characters means CNPJ (e.g. 14
            // digits), otherwise CPF (e.g. 11 digits).
            tcDadosTomador tcDadosTomador = infDps.TomadorServico = new tcDadosTomador();
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tcDadosTomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ,
                    }
                };
            }
            // The name and address are always sent, even without an identification.
            tcDadosTomador.RazaoSocial = nfse.Cli_RazaoSocial;
            tcEndereco tcEndereco = tcDadosTomador.Endereco = new tcEndereco();
            tcEndereco.Endereco = nfse.Cli_Logradouro;
            // A missing street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                tcEndereco.Numero = nfse.Cli_Numero;
            else
                tcEndereco.Numero = "1";
            // The complement is optional and left unset when empty.
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                tcEndereco.Complemento = nfse.Cli_Complemento;
            tcEndereco.Bairro = nfse.Cli_Bairro;
            // The city code is always flagged as specified.
            tcEndereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            tcEndereco.CodigoMunicipioSpecified = true;
            // Cli_Estado must match a tsUf member name exactly (case-sensitive), otherwise a plain
            // Exception is thrown.
            if (!Enum.IsDefined(typeof(tsUf), nfse.Cli_Estado)) throw new Exception("Estado do cliente inválido!");
            tcEndereco.Uf = (tsUf)Enum.Parse(typeof(tsUf), nfse.Cli_Estado);
            tcEndereco.UfSpecified = true;
            tcEndereco.Cep = nfse.Cli_CEP;
            tcContato tcContato = new tcContato();
            // Removes parentheses, dashes and underscores but not spaces, e.g. "(11) 9999-0000"
            // becomes "11 99990000".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                tcContato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // With several addresses separated by ';' only the first one is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] vetEmail = nfse.Cli_email.Split(';');
                    tcContato.Email = vetEmail[0];
                }
                else
                {
                    tcContato.Email = nfse.Cli_email;
                }
            }
            // Contato is always attached, even when both phone and email are empty.
            tcDadosTomador.Contato = tcContato;
            return tcDadosTomador;
        }

        #endregion
    }
}
