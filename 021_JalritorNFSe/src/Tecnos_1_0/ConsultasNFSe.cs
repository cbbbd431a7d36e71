/*
 * Builds lookup requests for a service invoice record, sends them through Transmissao and writes
 * the results back onto the same CAD_NFSe object. Each query method serializes a request object to
 * an XML file in the NFSe_Consulta folder and reloads it. It passes the children of the document's
 * second child node through a character-substitution helper, saves the file, sends the document
 * and hands the reply string to a matching ProcessaRetorno method. It then deletes the file. The
 * lot-status reply sets Situacao and SituacaoInfo from a status code or from error entries, and
 * for some outcomes starts a further lookup through ConsultaNFSe. The RPS lookup reply fills the
 * note number, verification code, tax values and link, and saves the Nfse element under
 * NFSe_Distribuicao.
 */
using System;
using System.Xml;
using Jalritor.NFS_e.Tecnos_1_0.Serializacao.ConsultarLoteRpsEnvio;
using Jalritor.NFS_e.Tecnos_1_0.Serializacao.ConsultarNfseRpsEnvio;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using System.IO;
using System.Xml.Serialization;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Tecnos_1_0
{
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {

        }
        /// <summary>
        /// Lot status is obtained through the lot query, so this delegates to Consultar_LoteRPS,
        /// which also processes the reply.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
        
        /// <summary>
        /// Reads the reply in two passes: first the first Situacao element, then any Codigo error
        /// entries. Both can apply, and the second pass appends to whatever SituacaoInfo the first
        /// pass set.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The reply is cleaned by AjustaRetorno before parsing; LoadXml throws XmlException if
            // what remains is not well-formed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Situacao").Count > 0)
            {
                var situacao = doc.GetElementsByTagName("Situacao")[0].InnerText;

                // Only the first Situacao element counts; a value outside "1" to "5" leaves
                // Situacao and SituacaoInfo unchanged.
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
                        // A processed lot is followed by a lookup of the note by RPS through
                        // ConsultaNFSe, which runs inside this call before the error pass below.
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // A cancelled note is also stored as Processado_Com_Sucesso; only
                        // SituacaoInfo tells the two outcomes apart.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                // These keep the last entry's values after the loop, so the E92 and E10 checks
                // below look only at the final Codigo.
                string codigo = String.Empty;
                string mensagem = String.Empty;
                string correcao = String.Empty;
                // Codigo and Mensagem are matched by position, so the reply must hold one
                // Mensagem per Codigo; Correcao is read from the same entry as Codigo.
                for (int i = 0, n = doc.GetElementsByTagName("Codigo").Count; i < n; i++)
                {
                    codigo = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = String.Empty;
                    // Correcao is looked up as a child of the Codigo element's parent; when there
                    // is none, an empty correction is shown.
                    XmlNode noCorrecao = doc.GetElementsByTagName("Codigo")[i].ParentNode["Correcao"];
                    if (noCorrecao != null)
                        correcao = noCorrecao.InnerText;

                    // Entries after the first start on a new line, and all of them are appended to
                    // whatever SituacaoInfo already held, including a status text set above.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // Example: when the last Codigo is E92, the accumulated error text is replaced by
                // a waiting message and Situacao becomes Aguardando.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //Em alguns casos onde a prefeitura disponibiliza o link da NFSe no retorno a mesma entrega um erro avisando que o lote foi convertido com sucesso.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
        }
        
        /// <summary>
        /// The request file is named from NumeroNota and CodEmpresas, so two calls for the same
        /// pair share one path, and FileMode.Create overwrites an existing file.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio notaEnvio = Gera_NFSePorRPS(nfse);

            string NomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminho = path_Arquivos.NFSe_Consulta + @"\" + NomeArquivo;

            XmlSerializer xs = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream writer = new FileStream(caminho, FileMode.Create);
            StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);

            // The serializer writes to the FileStream directly, and the stream is closed before
            // doc.Load reopens the same path.
            xs.Serialize(writer, notaEnvio);
            writer.Close();

            if (File.Exists(caminho))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(caminho);

                // XmlSerializer output starts with the XML declaration, so ChildNodes[1] is the
                // request's root element and only its children are passed to the helper.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
                doc.Save(caminho);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.ConsultarNFSeRpsEnvio(doc);

                ProcessaRetorno_NFSePorRPS(retorno, nfse, path_Arquivos);

                // The request file is deleted only when sending and processing return normally; an
                // exception leaves it on disk.
                File.Delete(caminho);
            }
        }

        /// <summary>
        /// Starts by marking the record as Processado_Com_Erro with empty SituacaoInfo. Only a
        /// reply holding InfNfse turns this into success, and a reply without it throws, so the
        /// record keeps the error state.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            // The reply is saved through ArquivosHelper before any check, so it is kept even when
            // this method throws.
            ArquivosHelper.SalvaArquivoRetornoNFSePorRPS(doc, nfse);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";
            
            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                var inf_nfse_node = XMLHelper.FindNode(doc.ChildNodes, "InfNfse");
                if (inf_nfse_node != null)
                {
                    XmlNode identificacao_tomador = XMLHelper.FindNode(inf_nfse_node.ChildNodes, "IdentificacaoTomador");
                    if (identificacao_tomador != null)
                    {
                        var cpf_cnpj_node = XMLHelper.FindNode(identificacao_tomador.ChildNodes, "CpfCnpj");
                        if (cpf_cnpj_node != null)
                        {
                            var cpf_cnpj = String.Empty;

                            // If both Cpf and Cnpj carry text, Cnpj wins because it is read
                            // second.
                            var cpf_node = XMLHelper.FindNode(cpf_cnpj_node.ChildNodes, "Cpf");
                            if (cpf_node != null)
                            {
                                if (!String.IsNullOrEmpty(cpf_node.InnerText))
                                    cpf_cnpj = cpf_node.InnerText;
                            }

                            var cnpj_node = XMLHelper.FindNode(cpf_cnpj_node.ChildNodes, "Cnpj");
                            if (cnpj_node != null)
                            {
                                if (!String.IsNullOrEmpty(cnpj_node.InnerText))
                                    cpf_cnpj = cnpj_node.InnerText;
                            }

                            if (!String.IsNullOrEmpty(cpf_cnpj))
                            {
                                // A taker document that differs from the record's Cli_CPF_CNPJ is
                                // treated as the RPS number and series being already taken by
                                // another note, and processing stops with an exception.
                                if (!cpf_cnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // NumeroNFSe is replaced only when the returned number is non-empty.
                    var nfse_number = XMLHelper.FindNode(inf_nfse_node.ChildNodes, "Numero").InnerText;
                    if (!String.IsNullOrEmpty(nfse_number))
                        nfse.NumeroNFSe = nfse_number;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (doc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = doc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (doc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    var outrasInformacoes = doc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The text is appended to MensagemAdicional with a leading space only when not
                    // already contained, so repeated lookups do not duplicate it; the same text is
                    // also stored as LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);

                    nfse.OutrasInformacoes = outrasInformacoes;
                    nfse.LinkNfse = outrasInformacoes;
                }

                // The file name uses NumeroNFSe as just updated from the reply.
                var filename = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                var caminho = path_Arquivos.NFSe_Distribuicao + @"\" + filename;

                var xmldata = string.Empty;
                if (doc.GetElementsByTagName("Nfse").Count > 0)
                    xmldata = doc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmldata))
                {
                    // doc is reloaded with only the Nfse element, so the tax lookups below search
                    // that element; when no Nfse element exists they search the full reply.
                    doc.LoadXml(xmldata);
                    doc.Save(caminho);
                }

                if (doc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Each tax value comes from the first matching element and is converted by
                    // ConversorHelper.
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
            }
            else
            {
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Identifies the RPS by the provider's document and municipal registration together with
        /// the RPS number, series and type taken from the record.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {

            ConsultarNfseRpsEnvio nota_envio = new ConsultarNfseRpsEnvio();

            ConsultarNfseRpsEnvioPrestador prestador = nota_envio.Prestador = new ConsultarNfseRpsEnvioPrestador();

            ConsultarNfseRpsEnvioPrestadorCpfCnpj prestador_cpfcnpj = new ConsultarNfseRpsEnvioPrestadorCpfCnpj();
            // Convert.ToUInt64 throws FormatException on non-numeric text, unlike the registration
            // below, which falls back to 0.
            prestador_cpfcnpj.Cnpj = Convert.ToUInt64(nfse.Emi_CPF_CNPJ);
            prestador.CpfCnpj = prestador_cpfcnpj;

            uint inscricao_Municipal = 0;
            // Example: a registration of "12.345" does not parse as UInt32 and is sent as 0.
            inscricao_Municipal = UInt32.TryParse(nfse.Emi_Inscricao_Municipal, out inscricao_Municipal) ? inscricao_Municipal : 0;
            prestador.InscricaoMunicipal = inscricao_Municipal;


            ConsultarNfseRpsEnvioIdentificacaoRps identificacaoRPS = nota_envio.IdentificacaoRps = new ConsultarNfseRpsEnvioIdentificacaoRps();

            long numeroRPS = 0;
            numeroRPS = long.TryParse(nfse.NumeroRPS, out numeroRPS) ? numeroRPS : 0;
            // An unparsable RPS number becomes 0; Convert.ToUInt64 throws OverflowException below 0.
            identificacaoRPS.Numero = Convert.ToUInt64(numeroRPS);
            identificacaoRPS.Serie = nfse.SerieRPS;
            identificacaoRPS.Tipo = Convert.ToByte(nfse.TipoRPS); //RPS

            return nota_envio;
        }
        /// <summary>
        /// Uses the same serialize, reload, send and delete sequence as Consultar_NFSePorRPS, but
        /// the request carries the protocol number and the reply goes to
        /// ProcessaRetorno_SituacaoLote.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio notaEnvio = Gera_LoteRPS(nfse);

            // The prefix differs from the RPS lookup's, so the two queries do not share a file for
            // the same note.
            string NomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminho = path_Arquivos.NFSe_Consulta + @"\" + NomeArquivo;

            XmlSerializer xs = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream writer = new FileStream(caminho, FileMode.Create);
            StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);

            xs.Serialize(writer, notaEnvio);
            writer.Close();

            if (File.Exists(caminho))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(caminho);

                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
                doc.Save(caminho);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.ConsultarLoteRPSEnvio(doc);

                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                File.Delete(caminho);
            }
        }

        /// <summary>
        /// The lot is identified only by the provider and the protocol number stored from the
        /// earlier submission; no RPS data is sent.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio nota_envio = new ConsultarLoteRpsEnvio();

            //prestador
            ConsultarLoteRpsEnvioPrestador prestador = nota_envio.Prestador = new ConsultarLoteRpsEnvioPrestador();

            ConsultarLoteRpsEnvioPrestadorCpfCnpj prestador_cpfcnpj = new ConsultarLoteRpsEnvioPrestadorCpfCnpj();
            prestador_cpfcnpj.Cnpj = Convert.ToUInt64(nfse.Emi_CPF_CNPJ);
            prestador.CpfCnpj = prestador_cpfcnpj;

            uint inscricao_Municipal = 0;
            inscricao_Municipal = UInt32.TryParse(nfse.Emi_Inscricao_Municipal, out inscricao_Municipal) ? inscricao_Municipal : 0;
            prestador.InscricaoMunicipal = inscricao_Municipal;

            nota_envio.Protocolo = nfse.NumeroProtocolo;

            return nota_envio;
        }
    }
}
