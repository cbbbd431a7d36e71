/*
 * Queries an NFS-e web service about one note and writes the answers back onto the note record.
 * There are two queries: the lot status, looked up by protocol, and the issued NFS-e, looked up by
 * RPS. Each entry point builds a serializable request with a Gera_* method and writes it to a
 * temporary XML file. It then reloads the file, replaces HTML characters, sends the document
 * through Transmissao and passes the reply to a ProcessaRetorno_* method. Those methods parse the
 * reply text and update status, messages, numbers and tax values on the same CAD_NFSe instance,
 * which is the only state the calls share. A successful lot status chains into an RPS query
 * through ConsultaNFSe.
 */
using System;
using System.Linq;
using System.Text;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Asten_2_02.Serializacao.servico_nfse;
using System.Xml.Serialization;
using System.IO;
using System.Xml;
using System.Web.Services.Protocols;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.UtilNfse;
using TextoHelper = Evvavex.Util.TextoHelper;

namespace Jalritor.NFS_e.Asten_2_02
{
    internal class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// The service configuration goes to Consultas, whose _servicoNfse field later tells
        /// Transmissao which endpoint URLs to use.
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        { }
        /// <summary>
        /// Entry point for the lot-status query; Consultar_SituacaoLote also routes here.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio _objeto = this.Gera_LoteRPS(nfse);

            // For NumeroNota 15 and CodEmpresas 3 this gives "consulta_lote_rps15_3.xml", so
            // repeated queries for the same note and company reuse one name.
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string fileName = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;
    
            XmlSerializer Serializador = new XmlSerializer(_objeto.GetType());
            // FileMode.Create truncates any file left behind by an earlier run under the same
            // name.
            System.IO.Stream Arquivo = new FileStream(fileName, FileMode.Create);
            StreamWriter Escritor = new StreamWriter(Arquivo, Encoding.UTF8);

            // The serializer writes straight to the stream, XML declaration first, which is why
            // the root element is read later as ChildNodes[1].
            Serializador.Serialize(Arquivo, _objeto);
            Arquivo.Close();

            if (System.IO.File.Exists(fileName))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(fileName);

                // ChildNodes[0] is the XML declaration, so index 1 is the request root whose
                // children get their HTML characters replaced.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(fileName);

                // Envio do arquivo para o webservice
                Transmissao transmissao = new Transmissao(this._servicoNfse, certificado);
                string retorno = transmissao.ConsultarLoteRPSEnvio(xmlDoc);
                // The reply updates nfse in place; nothing is returned.
                this.ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                // The temporary file is removed only after the reply has been processed, so an
                // exception while sending or parsing leaves it on disk.
                System.IO.File.Delete(fileName);
            }
        }
        /// <summary>
        /// Maps the lot-status reply onto nfse in three passes that run in order: the Situacao
        /// code, then error codes, then the tax values.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Situacao").Count > 0)
            {
                string Situacao = doc.GetElementsByTagName("Situacao")[0].InnerText;

                // Values outside 1 to 5 match no case and leave Situacao and SituacaoInfo as they
                // were.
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
                        // A processed lot triggers a follow-up query by RPS to fetch the issued
                        // note itself.
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // A cancelled note is still stored as Processado_Com_Sucesso; only
                        // SituacaoInfo records the cancellation.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // This block runs after the Situacao switch and can overwrite what the switch set.
            if (doc.GetElementsByTagName("Codigo").Count > 0) // Em caso de erro, verificar o código do erro para ajustar quando for duplicidade
            {
                string codigoErro = string.Empty;
                string mensagemErro = string.Empty;
                string correcaoErro = string.Empty;

                int total = doc.GetElementsByTagName("Codigo").Count;

                // Each Mensagem is read at the same index as its Codigo, so the reply must carry
                // one Mensagem per Codigo. Correcao is optional and is read from the element that
                // holds the same Codigo.
                for (int indice = 0; indice < total; indice++)
                {
                    codigoErro = doc.GetElementsByTagName("Codigo")[indice].InnerText;
                    mensagemErro = doc.GetElementsByTagName("Mensagem")[indice].InnerText;
                    correcaoErro = string.Empty;

                    XmlElement mensagemRetorno = doc.GetElementsByTagName("Codigo")[indice].ParentNode as XmlElement;
                    if (mensagemRetorno != null && mensagemRetorno.GetElementsByTagName("Correcao").Count > 0)
                        correcaoErro = mensagemRetorno.GetElementsByTagName("Correcao")[0].InnerText;
                    // Separates the messages with line breaks, so SituacaoInfo ends up with one
                    // line per Codigo.
                    if (indice > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErro, mensagemErro, correcaoErro);
                }

                // After the loop codigoErro holds only the last code; codes E4 then E92 give the
                // waiting state, while E92 then E4 do not. This branch also replaces the
                // accumulated error text.
                if (codigoErro.Equals("E92") || codigoErro.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))// Lote duplicado
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            // Each tax value is taken from the first matching element anywhere in the reply and is
            // left unchanged when the element is absent.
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
        }
        /// <summary>
        /// Builds the lot query from the issuer's identity and the protocol that was stored when
        /// the lot was sent.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio consultarLote = new ConsultarLoteRpsEnvio();

            // More than 11 characters selects Cnpj: a 14-digit CNPJ gives Cnpj and an 11-digit CPF
            // gives Cpf. A formatted CPF such as "123.456.789-01" has 14 characters and is
            // therefore tagged Cnpj.
            tcIdentificacaoPrestador prestador = consultarLote.Prestador = new tcIdentificacaoPrestador()
            {
                CpfCnpj = new tcCpfCnpj() { ItemElementName = (nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf), Item = nfse.Emi_CPF_CNPJ },
            };
            long _ret = 0;
            // "00123" becomes "123", and anything not parsable as a long, such as "12.345",
            // becomes "0".
            _ret = long.TryParse(nfse.Emi_Inscricao_Municipal, out _ret) ? _ret : 0;
            prestador.InscricaoMunicipal = _ret.ToString();
            prestador.Token = nfse.TokenNFSeEmpresa;           

            consultarLote.Protocolo = nfse.NumeroProtocolo;

            return consultarLote;
        }

        /// <summary>
        /// Entry point for the query that fetches the issued NFS-e by its RPS number, series and
        /// type.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio _objeto = this.Gera_NFSePorRPS(nfse);

            // This name has an underscore before the number, unlike the lot query, so the two
            // queries never share a temporary file.
            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string fileName = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            XmlSerializer Serializador = new XmlSerializer(_objeto.GetType());
            System.IO.Stream Arquivo = new FileStream(fileName, FileMode.Create);
            StreamWriter Escritor = new StreamWriter(Arquivo, Encoding.UTF8);

            Serializador.Serialize(Arquivo, _objeto);
            Arquivo.Close();

            if (System.IO.File.Exists(fileName))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(fileName);

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                xmlDoc.Save(fileName);

                // Envio do arquivo para o webservice
                Transmissao transmissao = new Transmissao(this._servicoNfse, certificado);
                string retorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);
                // Unlike the lot path, no certificate is passed on, so this reply cannot start a
                // further web-service query.
                this.ProcessaRetorno_NFSePorRPS(retorno, nfse, path_Arquivos);

                System.IO.File.Delete(fileName);
            }
        }
        /// <summary>
        /// Accepts the reply only when it contains InfNfse. It checks that the note belongs to this
        /// customer, then copies the number, verification code, extra information and tax values
        /// and saves the Nfse element as a distribution file.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            // Error is the default, so both exceptions below leave nfse marked
            // Processado_Com_Erro.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                #region Valida se NFS-e pertence ao tomador
                XmlNode infNfse = XMLHelper.FindNode(doc.ChildNodes, "InfNfse");
                if (infNfse != null)
                {
                    XmlNode identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        XmlNode tomadorCPFCNPJ = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (tomadorCPFCNPJ != null)
                        {
                            string cpfCNPJTomador = string.Empty;
                            XmlNode tomadorCPF = XMLHelper.FindNode(tomadorCPFCNPJ.ChildNodes, "Cpf");
                            if (tomadorCPF != null)
                            {
                                if (!string.IsNullOrEmpty(tomadorCPF.InnerText))
                                    cpfCNPJTomador = tomadorCPF.InnerText;

                            }
                            // Cnpj is read after Cpf, so when both are filled the Cnpj value is
                            // the one compared.
                            XmlNode tomadorCNPJ = XMLHelper.FindNode(tomadorCPFCNPJ.ChildNodes, "Cnpj");
                            if (tomadorCNPJ != null)
                            {
                                if (!string.IsNullOrEmpty(tomadorCNPJ.InnerText))
                                    cpfCNPJTomador = tomadorCNPJ.InnerText;

                            }
                            if (!string.IsNullOrEmpty(cpfCNPJTomador))
                            {
                                // The comparison is exact, so the same document stored with
                                // different punctuation or padding also counts as a mismatch. A
                                // mismatch means the RPS number already belongs to another
                                // customer's note, and the method throws.
                                if (!cpfCNPJTomador.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));

                            }
                        }
                    }

                    // The InfNfse node must have a Numero child; an empty number keeps the
                    // NumeroNFSe already on nfse.
                    string numeroNFSe = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;

                }
                #endregion

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (doc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = doc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (doc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string valor = doc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // Appends the text only when it is not already there, so repeated queries do
                    // not duplicate it in MensagemAdicional.
                    if (!nfse.MensagemAdicional.Contains(valor))
                        nfse.MensagemAdicional += string.Format(" {0}", valor);
                    nfse.OutrasInformacoes = valor;
                    // The same OutrasInformacoes text is stored both as the information and as the
                    // note link.
                    nfse.LinkNfse = valor;
                }
                // Gera XML de Distribuição               
                string nomeArquivoXML = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // The file name uses NumeroNFSe, which may have just been set from the reply.
                string fileNameXML = path_Arquivos.NFSe_Distribuicao + @"\" + nomeArquivoXML;

                String xmlCriado = string.Empty;
                if (doc.GetElementsByTagName("Nfse").Count > 0)
                    xmlCriado = doc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlCriado))
                {
                    // From here on doc holds only the Nfse element, so the tax lookups below
                    // search within it. Without an Nfse element they search the whole reply.
                    doc.LoadXml(xmlCriado);
                    doc.Save(fileNameXML);
                }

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

            }
            else
            {
                // A reply without InfNfse counts as a failure even when it carries no error code.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }
        /// <summary>
        /// Builds the by-RPS query from the issuer's identity and the RPS number, series and type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio consultarLote = new ConsultarNfseRpsEnvio();

            tcIdentificacaoPrestador prestador = consultarLote.Prestador = new tcIdentificacaoPrestador()
            {
                CpfCnpj = new tcCpfCnpj() { ItemElementName = (nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf), Item = nfse.Emi_CPF_CNPJ },
                InscricaoMunicipal = nfse.Emi_Inscricao_Municipal,
                Token = nfse.TokenNFSeEmpresa
            };

            tcIdentificacaoRps rps = consultarLote.IdentificacaoRps = new tcIdentificacaoRps();
            long _ret = 0;
            // A non-numeric RPS number is sent as "0" rather than rejected.
            _ret = long.TryParse(nfse.NumeroRPS, out _ret) ? _ret : 0;
            rps.Numero = _ret.ToString();
            rps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws when TipoRPS cannot be converted to an sbyte, so the request
            // is never sent in that case.
            rps.Tipo = Convert.ToSByte(nfse.TipoRPS);            

            return consultarLote;
        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The lot-status request and the lot query are the same call, with the same reply
            // handling.
            this.Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
