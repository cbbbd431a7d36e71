/*
 * Runs three queries against the municipal service for one CAD_NFSe: lot situation by protocol,
 * the invoice by its RPS identification, and the lot by protocol. Each query method builds a
 * request object, serializes it to a file in the NFSe_Consulta folder and escapes its text nodes.
 * It then sends the file unsigned through the matching Transmissao call, processes the reply and
 * deletes the file. The lot situation and lot queries share ProcessaRetorno_SituacaoLote, which
 * may start a further ConsultaNFSe query by RPS or by lot depending on the outcome. The reply to
 * the RPS query fills in the invoice number, amounts and a distribution copy of the invoice XML.
 */
using System;
using Jalritor.NFS_e.Entidade;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.WebISS_1_0.Serializacao.servico_consultar_situacao_lote_rps_envio;
using Jalritor.NFS_e.UtilNfse;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;
using static System.Environment;

namespace Jalritor.NFS_e.WebISS_1_0
{
    internal class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        /// <summary>
        /// The result is written into nfse. If building, sending or parsing throws, the request
        /// file is not deleted.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var consultarSituacaoLoteRpsEnvio = Gera_SituacaoLote(nfse);

            // For NumeroNota 15 and CodEmpresas 2 this writes consulta_situacao_lote_15_2.xml,
            // replacing any file of that name.
            var nom_arquivo = $"consulta_situacao_lote_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml";
            var endArquivo = path_Arquivos.NFSe_Consulta + "\\" + nom_arquivo;
            var serializer = new XmlSerializer(typeof(ConsultarSituacaoLoteRpsEnvio));
            Stream stream = new FileStream(endArquivo, FileMode.Create);
            var writer = new StreamWriter(stream, Encoding.UTF8);
            serializer.Serialize(stream, consultarSituacaoLoteRpsEnvio);
            stream.Close();

            if (File.Exists(endArquivo))
            {
                var xmlDoc = new XmlDocument { PreserveWhitespace = false };
                xmlDoc.Load(endArquivo);

                // ChildNodes[1] is the root element after the XML declaration. The escaped
                // document is saved so the file matches what is sent.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(endArquivo);

                // Envia
                var envia = new Transmissao(_servicoNfse, certificado);

                var xmlRetorno = envia.ConsultarSituacaoLoteRpsEnvio(xmlDoc);

                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(endArquivo);
            }
        }

        /// <summary>
        /// Maps the reply's first Situacao element to a state, then inspects error codes. Situacao
        /// values 4 and 5 both set Processado_Com_Sucesso and immediately query the invoice by RPS.
        /// A value outside 1 to 5 leaves state and text unchanged. Without a Situacao element, the
        /// state from before this call stays and drives the last branch.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            if (xmlDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                switch (xmlDoc.GetElementsByTagName("Situacao")[0].InnerText)
                {
                    case "1": //1 - Não Recebido;
                        nfse.SituacaoInfo = "1 - Não Recebido";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
                        break;
                    case "2": //2 – Não Processado;
                        nfse.SituacaoInfo = "2 – Não Processado";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
                        break;
                    case "3":// 3 – Processado com Erro;
                        nfse.SituacaoInfo = "3 – Processado com Erro";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;
                    case "4":// 4 – Processado com Sucesso;
                    {
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    }
                    case "5":// 5 – Nfse cancelada;
                    {
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    }
                }
            }

            // The E92 and E10 checks below look only at the last code in the reply, since codigo
            // keeps the value from the final iteration.
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty, mensagem = string.Empty, correcao = string.Empty;
                for
                    (int i = 0, n = xmlDoc.GetElementsByTagName("Codigo").Count; i < n; ++i)
                {
                    codigo = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;
                    // The first message is appended straight after the situation text set above,
                    // with no separator; later ones start on a new line.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += $"Erro:{codigo} | Mensagem:{mensagem} | Correção:{correcao}";
                }

                if (codigo.Equals("E92"))
                {
                    // E92 replaces all accumulated error text with a waiting message and sets
                    // Aguardando.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Both E10 and E010 are treated as a processed lot, so the invoice is fetched by
                // RPS. Codes are compared here without trimming.
                if (codigo.Equals("E10") || codigo.Equals("E010") )
                {

                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
            {
                ConsultaNFSe consulta = new ConsultaNFSe();
                consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
            }
        }

        /// <summary>
        /// Builds the situation request from the protocol and the issuer identification.
        /// </summary>
        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            var ConsultarSituacaoLoteRpsEnvio = new ConsultarSituacaoLoteRpsEnvio();

            var Prestador = (ConsultarSituacaoLoteRpsEnvio.Prestador = new tcIdentificacaoPrestador());
            ConsultarSituacaoLoteRpsEnvio.Protocolo = nfse.NumeroProtocolo;
            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            var InscricaoMunicipal = 0L;
            // The municipal registration is normalised through long: 00123 becomes 123, and
            // anything non-numeric or with separators, such as 12.345, becomes 0.
            InscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;
            Prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();

            return ConsultarSituacaoLoteRpsEnvio;
        }

        /// <summary>
        /// Fetches the issued invoice for the note's RPS number, series and type.
        /// ProcessaRetorno_NFSePorRPS throws if no invoice comes back.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var consultarNFSePorRPS = Gera_NFSePorRPS(nfse);

            var nom_arquivo = $"consulta_nfse_por_rps_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml";
            var endArquivo = path_Arquivos.NFSe_Consulta + "\\" + nom_arquivo;
            var serializer = new XmlSerializer(typeof(WebISS_1_0.Serializacao.servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio));
            Stream stream = new FileStream(endArquivo, FileMode.Create);
            var writer = new StreamWriter(stream, Encoding.UTF8);
            serializer.Serialize(stream, consultarNFSePorRPS);
            stream.Close();

            if (File.Exists(endArquivo))
            {
                var xmlDoc = new XmlDocument { PreserveWhitespace = false };
                xmlDoc.Load(endArquivo);

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(endArquivo);

                // Envia
                var envia = new Transmissao(_servicoNfse, certificado);

                var xmlRetorno = envia.ConsultarNFSeRpsEnvio(xmlDoc);

                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                File.Delete(endArquivo);
            }
        }

        /// <summary>
        /// Starts from Processado_Com_Erro with empty text and moves to success only when the reply
        /// holds an InfNfse element; otherwise it throws NFSeCustomException.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                var infNfse = XMLHelper.FindNode(xmlDoc.ChildNodes, "InfNfse");
                if (infNfse != null)
                {
                    var identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        var cpfCnpj = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpj != null)
                        {
                            string cpfCnpj_str = string.Empty;

                            var cpf = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    cpfCnpj_str = cpf.InnerText;

                            var cnpj = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpj_str = cnpj.InnerText;

                            // A non-empty Cnpj takes precedence over Cpf. If the returned
                            // recipient document differs from Cli_CPF_CNPJ, processing stops with
                            // an exception before NumeroNFSe or the success state is set.
                            if (!string.IsNullOrEmpty(cpfCnpj_str))
                                if (!cpfCnpj_str.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException($"Número de RPS: {nfse.NumeroNota}, Série: {nfse.SerieRPS} já utilizado. Verifique a configuração de numeração da nota!");
                        }
                    }
                    // The invoice number comes from the Numero element under InfNfse and replaces
                    // NumeroNFSe only when not empty.
                    var numero = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numero))
                        nfse.NumeroNFSe = numero;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // RetornoXML keeps the whole cleaned reply, not just the invoice element.
                nfse.RetornoXML = xmlRetorno;

                if (xmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0) nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;
                if (xmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    var outrasInfo = xmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The text is appended with a leading space only if MensagemAdicional does not
                    // already contain it, so repeated queries don't duplicate it. The same text is
                    // also stored in OutrasInformacoes and LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outrasInfo))
                        nfse.MensagemAdicional += $" {outrasInfo}";
                    nfse.OutrasInformacoes = outrasInfo;
                    nfse.LinkNfse = outrasInfo;
                }

                // Uses NumeroNFSe as just updated: NumeroNFSe 123 and CodEmpresas 2 give
                // NFSe_123_2.xml in the NFSe_Distribuicao folder.
                var nom_arquivo = $"NFSe_{nfse.NumeroNFSe}_{nfse.CodEmpresas}.xml";
                var endArquivo = path_Arquivos.NFSe_Distribuicao + "\\" + nom_arquivo;
                string notaXml = string.Empty;
                if (xmlDoc.GetElementsByTagName("Nfse").Count > 0)
                    notaXml = xmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;
                if (!string.IsNullOrEmpty(notaXml))
                {
                    // From here xmlDoc holds only the Nfse element, so the amount lookups below
                    // search that element. When there was no Nfse element, they search the whole
                    // reply.
                    xmlDoc.LoadXml(notaXml);
                    xmlDoc.Save(endArquivo);
                }

                if (xmlDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(
                        xmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                    // The rate is scaled by 100, so a reply value read as 0.05 is stored as 5.
                    nfse.Ret_Aliquota = nfse.Ret_Aliquota * 100;
                }
                if (xmlDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(
                        xmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }
                if (xmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(
                        xmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }
                if (xmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(
                        xmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
            else
            {
                throw new NFSeCustomException($"O serviço municipal requisitado não retornou a NFSe solicitada. " +
                    $"RPs(Número NF): {nfse.NumeroNota}, Série: {nfse.SerieRPS}. Contate o Suporte!");
            }
        }

        /// <summary>
        /// Builds the RPS query from the issuer identification plus the RPS number, series and
        /// type.
        /// </summary>
        private Serializacao.servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            var ConsultarNfseRpsEnvio = new Serializacao.servico_consultar_nfse_rps_envio.ConsultarNfseRpsEnvio();

            var Prestador = (ConsultarNfseRpsEnvio.Prestador = new Serializacao.servico_consultar_nfse_rps_envio.tcIdentificacaoPrestador());
            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            var InscricaoMunicipal = 0L;
            InscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;
            Prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();

            var identificacaoRps = (ConsultarNfseRpsEnvio.IdentificacaoRps = new Serializacao.servico_consultar_nfse_rps_envio.tcIdentificacaoRps());
            var Numero = 0L;
            // Same long normalisation as the registration: RPS 0042 is sent as 42, and a
            // non-numeric value as 0.
            Numero = long.TryParse(nfse.NumeroRPS, out Numero) ? Numero : 0;
            identificacaoRps.Numero = Numero.ToString();
            identificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws if TipoRPS is outside -128 to 127.
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return ConsultarNfseRpsEnvio;
        }

        /// <summary>
        /// Queries the lot by protocol and reuses the lot situation reply handling, including its
        /// follow-up queries.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var consultarLoteRPS = Gera_LoteRPS(nfse);

            // NumeroNota 15 and CodEmpresas 2 give consulta_lote_rps15_2.xml.
            var nom_arquivo = $"consulta_lote_rps{nfse.NumeroNota}_{nfse.CodEmpresas}.xml";
            var endArquivo = path_Arquivos.NFSe_Consulta + "\\" + nom_arquivo;
            var serializer = new XmlSerializer(typeof(WebISS_1_0.Serializacao.servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio));
            Stream stream = new FileStream(endArquivo, FileMode.Create);
            var writer = new StreamWriter(stream, Encoding.UTF8);
            serializer.Serialize(stream, consultarLoteRPS);
            stream.Close();

            if (File.Exists(endArquivo))
            {
                var xmlDoc = new XmlDocument { PreserveWhitespace = false };
                xmlDoc.Load(endArquivo);

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(endArquivo);

                // Envia
                var envia = new Transmissao(_servicoNfse, certificado);

                var xmlRetorno = envia.ConsultarLoteRPSEnvio(xmlDoc);

                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(endArquivo);
            }
        }

        /// <summary>
        /// Same issuer normalisation as Gera_SituacaoLote, with the protocol added.
        /// </summary>
        private Serializacao.servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            var ConsultarLoteRPS = new Serializacao.servico_consultar_lote_rps_envio.ConsultarLoteRpsEnvio();

            var Prestador = (ConsultarLoteRPS.Prestador = new Serializacao.servico_consultar_lote_rps_envio.tcIdentificacaoPrestador());
            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            var InscricaoMunicipal = 0L;
            InscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;
            Prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();
            ConsultarLoteRPS.Protocolo = nfse.NumeroProtocolo;

            return ConsultarLoteRPS;
        }
    }
}
