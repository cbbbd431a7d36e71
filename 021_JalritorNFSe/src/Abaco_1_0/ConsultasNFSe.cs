/*
 * Sends three kinds of NFSe query to the municipal web service and writes the answers back onto
 * the CAD_NFSe record it is given. The three queries are lote situation, NFSe by RPS and lote RPS.
 * Each Consultar_ method follows the same pipeline: build a request object from the record,
 * serialize it to a temporary file under NFSe_Consulta, reload it, run SubstituiCaracteresHTML
 * over the root's children, save it, send it through a new Transmissao, process the response and
 * delete the file. The situation processor can start follow-up queries through ConsultaNFSe. The
 * record is changed in place and is the only state the steps share.
 */
using Jalritor.NFS_e.Abaco_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.Abaco_1_0.Serializacao.nfse;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;

namespace Jalritor.NFS_e.Abaco_1_0
{
    /// <summary>
    /// Realiza as consultas pelos serviços web
    /// </summary>
    class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// The service configuration goes to the base Consultas, which supplies the _servicoNfse
        /// field passed to every Transmissao below.
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        { }

        #region Métodos Internos
        #region Consultar SituacaoLote

        /// <summary>
        /// The request carries nfse.NumeroProtocolo and the provider's identification, so the lote
        /// must already have a protocol number from an earlier submission.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarSituacaoLoteRpsEnvio xmlEnvio = Gera_SituacaoLote(nfse);

            // Note number and company code keep the file names apart, e.g. nota 15 of empresa 3
            // gives consulta_situacao_lote_15_3.xml.
            string nomeArquivo = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            //Grava o XML foi gerado para envio em uma pasta e exclui posteriormente
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarSituacaoLoteRpsEnvio));
            // FileMode.Create overwrites any file of the same name left behind by an earlier run.
            Stream fs = new FileStream(path, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, System.Text.Encoding.UTF8);
            serializer.Serialize(fs, xmlEnvio);
            fs.Close();

            //Envia o XML para webservice
            //XML ENVIO
            if (File.Exists(path))
            {
                // Reloading the saved file lets the character substitution work on the DOM before
                // the document is sent.
                System.Xml.XmlDocument xml = new XmlDocument();
                xml.PreserveWhitespace = false;
                xml.Load(path);
                // Index 1 is the root element, because the serialized document starts with the XML
                // declaration at index 0.
                xml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xml.Save(path);

                Transmissao enviaNFSe = new Transmissao(_servicoNfse, certificado);
                String retornoWS = enviaNFSe.ConsultarSituacaoLoteRpsEnvio(xml);

                // The response is processed before the temporary file is deleted, so if processing
                // throws, the file stays on disk.
                ProcessaRetorno_SituacaoLote(retornoWS, nfse, certificado, path_Arquivos);

                File.Delete(path);
            }

        }

        /// <summary>
        /// Processa o retorno da consulta
        /// </summary>
        /// <param name="xmlRetorno"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //Corrigi erros na string do xml: CM & T, Enter dos objetos abaixo
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            // The cleaned string is parsed into a DOM; LoadXml throws if it is still not
            // well-formed XML.
            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            //Pega XML da nota Lote Processado com Sucesso
            if (xmlRet.GetElementsByTagName("Situacao").Count > 0)
            {
                // Only the first Situacao element is read. Codes outside 1 to 5 leave Situacao and
                // SituacaoInfo as they were.
                string situacaoRet = xmlRet.GetElementsByTagName("Situacao")[0].InnerText;
                switch (situacaoRet)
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
                    // Code 4 marks success and at once queries the NFSe by RPS, so the issued
                    // note's data is fetched in the same call.
                    case "4":
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        (new ConsultaNFSe()).Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    // A cancelled note (5) keeps its text in SituacaoInfo but gets the success
                    // status, and is also fetched by RPS.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        (new ConsultaNFSe()).Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            //Busca mensagem de retorno, não irá ocorrer caso o lote seja processado com sucesso
            if (xmlRet.GetElementsByTagName("Codigo").Count > 0)
            {
                // When the response has no Codigo element and the record is Processado_Com_Erro,
                // the else branch below queries the lote by RPS instead.
                string erroCodigo = string.Empty;
                string erroMensagem = string.Empty;
                string erroCorrecao = string.Empty;
                // Mensagem is read at the same index as Codigo, so each error is expected to have
                // both. Correcao is optional, which is why its count is checked before indexing.
                int _totErros = xmlRet.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < _totErros; i++)
                {
                    erroCodigo = xmlRet.GetElementsByTagName("Codigo")[i].InnerText;
                    erroMensagem = xmlRet.GetElementsByTagName("Mensagem")[i].InnerText;
                    erroCorrecao = string.Empty;
                    if (xmlRet.GetElementsByTagName("Correcao").Count > i)
                        erroCorrecao = xmlRet.GetElementsByTagName("Correcao")[i].InnerText;

                    // The first error is appended straight after any situation text, with no line
                    // break. For example, Situacao 3 followed by errors E1 and E2 yields "3 –
                    // Processado com Erro" + "Erro:E1 | ..." and then a new line with "Erro:E2 |
                    // ...".
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erroCodigo, erroMensagem, erroCorrecao);
                }

                //tratativa
                if (erroCodigo.Equals("E92")) // RPS ainda não foi convertido!
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // Both the three-character and the four-character form of code 10 are treated as a
                // processed lote, and the note is fetched by RPS.
                if (erroCodigo.Equals("E10") || erroCodigo.Equals("E010")) // lote processado e nfse com erro
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    (new ConsultaNFSe()).Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                (new ConsultaNFSe()).Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
        }

        /// <summary>
        /// Builds the lote-situation request from the protocol number and the issuer's CNPJ and
        /// municipal registration.
        /// </summary>
        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            ConsultarSituacaoLoteRpsEnvio xmlEnvio = new ConsultarSituacaoLoteRpsEnvio();

            // The chained assignment attaches the new provider to the request and keeps a local
            // reference for filling it in.
            tcIdentificacaoPrestador prestador = xmlEnvio.Prestador = new tcIdentificacaoPrestador();

            xmlEnvio.Protocolo = nfse.NumeroProtocolo;

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long _imCgc = 0;
            // A non-numeric or empty registration becomes "0", and leading zeros are dropped, e.g.
            // "00123" gives "123" and "12.345-6" gives "0".
            _imCgc = long.TryParse(nfse.Emi_Inscricao_Municipal, out _imCgc) ? _imCgc : 0;
            prestador.InscricaoMunicipal = _imCgc.ToString();

            return xmlEnvio;
        }
        #endregion

        #region Consultar NFSe Por RPS 

        /// <summary>
        /// Same pipeline as the situation query, but against the NFSe-by-RPS endpoint. The response
        /// processor needs no certificate because it starts no further queries.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio xmlEnvio = Gera_NFSePorRPS(nfse);

            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            //Grava o XML foi gerado para envio em uma pasta e exclui posteriormente
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream fs = new FileStream(path, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, System.Text.Encoding.UTF8);
            serializer.Serialize(fs, xmlEnvio);
            fs.Close();

            //Envia o XML para webservice
            //XML ENVIO
            if (File.Exists(path))
            {
                System.Xml.XmlDocument xml = new XmlDocument();
                xml.PreserveWhitespace = false;
                xml.Load(path);
                xml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xml.Save(path);

                Transmissao enviaNFSe = new Transmissao(_servicoNfse, certificado);
                String retornoWS = enviaNFSe.ConsultarNFSeRpsEnvio(xml);

                ProcessaRetorno_NFSePorRPS(retornoWS, nfse, path_Arquivos);

                File.Delete(path);
            }
        }

        /// <summary>
        /// Processa o retorno da consulta
        /// </summary>
        /// <param name="xmlRetorno"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            //Corrigi erros na string do xml: CM & T, Enter dos objetos abaixo
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            // Any failure to parse ends here with an exception, before the status defaults below
            // are set.
            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            // The status defaults to error and empty info first. Every path that does not reach
            // the success assignment keeps them, including the exception thrown when no InfNfse is
            // returned.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            //Pega XML da nota Lote Processado com Sucesso
            if (xmlRet.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode InfNfse = xmlRet.ChildNodes.FindNode("InfNfse");

                if (InfNfse != null)
                {
                    XmlNode IdentificacaoTomador = InfNfse.ChildNodes.FindNode("IdentificacaoTomador");
                    if (IdentificacaoTomador != null)
                    {
                        XmlNode CpfCnpj = IdentificacaoTomador.ChildNodes.FindNode("CpfCnpj");
                        if (CpfCnpj != null)
                        {
                            // Cnpj is checked after Cpf, so when both are filled the Cnpj wins.
                            String _CpfCnpj = string.Empty;
                            XmlNode Cpf = CpfCnpj.ChildNodes.FindNode("Cpf");
                            if (Cpf != null)
                            {
                                if (!string.IsNullOrEmpty(Cpf.InnerText))
                                    _CpfCnpj = Cpf.InnerText;
                            }

                            XmlNode Cnpj = CpfCnpj.ChildNodes.FindNode("Cnpj");
                            if (Cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(Cnpj.InnerText))
                                    _CpfCnpj = Cnpj.InnerText;
                            }

                            // A different taker document means this RPS number and series already
                            // belong to another client's note, so processing stops. The comparison
                            // is exact, so both values must use the same formatting.
                            if (!string.IsNullOrEmpty(_CpfCnpj))
                            {
                                // Verifica duplicidade de RPS
                                if (!_CpfCnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }



                    //atribui número da nota fiscal
                    string numeroNFSe = InfNfse.ChildNodes.FindNode("Numero").InnerText;
                    // An empty Numero keeps whatever NumeroNFSe the record already had.
                    if (!string.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;
                }

                // Success is set whenever an InfNfse element exists anywhere in the response, even
                // if the lookup above found none.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The full cleaned response is kept, not just the note fragment saved to disk.
                nfse.RetornoXML = xmlRetorno;

                if (xmlRet.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRet.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlRet.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string _OutrasInformacoes = xmlRet.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The text is appended only if it is not already there, so repeated queries do
                    // not duplicate it. MensagemAdicional must not be null here.
                    if (!nfse.MensagemAdicional.Contains(_OutrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", _OutrasInformacoes);

                    nfse.OutrasInformacoes = _OutrasInformacoes;
                    nfse.LinkNfse = _OutrasInformacoes;
                }


                // Salvar Nota xml com assinatura                
                string nomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // The saved note is named after the NumeroNFSe just read, e.g. note 987 of empresa
                // 3 gives NFSe_987_3.xml in NFSe_Distribuicao.
                string path = path_Arquivos.NFSe_Distribuicao + @"\" + nomeArquivo;
                string _Nfse = string.Empty;

                // The first Nfse element's OuterXml keeps all of its child elements, including any
                // signature inside it.
                if (xmlRet.GetElementsByTagName("Nfse").Count > 0)
                    _Nfse = xmlRet.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(_Nfse))
                {
                    // xmlRet is replaced by the note fragment alone, so the tax lookups below
                    // search only inside the note. Without an Nfse element they search the whole
                    // response.
                    xmlRet.LoadXml(_Nfse);
                    xmlRet.Save(path);
                }
                if (xmlRet.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = xmlRet.GetElementsByTagName("Aliquota")[0].InnerText.RetornaValorDecimal();
                }
                if (xmlRet.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = xmlRet.GetElementsByTagName("ValorIss")[0].InnerText.RetornaValorDecimal();
                }
                if (xmlRet.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = xmlRet.GetElementsByTagName("BaseCalculo")[0].InnerText.RetornaValorDecimal();
                }
                if (xmlRet.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = xmlRet.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText.RetornaValorDecimal();
                }

            }
            else
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
        }

        /// <summary>
        /// Builds the by-RPS request from the issuer's identification and the RPS number, series
        /// and type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio xmlEnvio = new ConsultarNfseRpsEnvio();

            tcIdentificacaoPrestador prestador = xmlEnvio.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long _imCgc = 0;
            _imCgc = long.TryParse(nfse.Emi_Inscricao_Municipal, out _imCgc) ? _imCgc : 0;
            prestador.InscricaoMunicipal = _imCgc.ToString();

            tcIdentificacaoRps Rps = xmlEnvio.IdentificacaoRps = new tcIdentificacaoRps();

            long _numeroRps = 0;
            // Same normalization as the registration: a non-numeric RPS number is sent as "0", and
            // "0042" is sent as "42".
            _numeroRps = long.TryParse(nfse.NumeroRPS, out _numeroRps) ? _numeroRps : 0;
            Rps.Numero = _numeroRps.ToString();

            Rps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws if TipoRPS cannot be converted or falls outside -128 to 127.
            Rps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return xmlEnvio;
        }


        #endregion

        #region Consultar LoteRPS 

        /// <summary>
        /// The lote response goes to the same processor as the situation query, so its Situacao and
        /// Codigo elements go through the same mapping and follow-up queries.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio xmlEnvio = Gera_LoteRPS(nfse);

            // The name has no separator before the note number, e.g. nota 15 of empresa 3 gives
            // consulta_lote_rps15_3.xml.
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            //Grava o XML foi gerado para envio em uma pasta e exclui posteriormente
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream fs = new FileStream(path, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, System.Text.Encoding.UTF8);
            serializer.Serialize(fs, xmlEnvio);
            fs.Close();

            //Envia o XML para webservice
            //XML ENVIO
            if (File.Exists(path))
            {
                System.Xml.XmlDocument xml = new XmlDocument();
                xml.PreserveWhitespace = false;
                xml.Load(path);
                xml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xml.Save(path);

                Transmissao enviaNFSe = new Transmissao(_servicoNfse, certificado);
                String retornoWS = enviaNFSe.ConsultarLoteRPSEnvio(xml);

                ProcessaRetorno_SituacaoLote(retornoWS, nfse, certificado, path_Arquivos);

                File.Delete(path);
            }
        }

        /// <summary>
        /// Carries the same fields as the situation request, protocol and provider, but in the lote
        /// RPS request type.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio xmlEnvio = new ConsultarLoteRpsEnvio();

            tcIdentificacaoPrestador prestador = xmlEnvio.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long _imCgc = 0;
            _imCgc = long.TryParse(nfse.Emi_Inscricao_Municipal, out _imCgc) ? _imCgc : 0;
            prestador.InscricaoMunicipal = _imCgc.ToString();
            xmlEnvio.Protocolo = nfse.NumeroProtocolo;

            return xmlEnvio;
        }

        #endregion
        #endregion
    }
}
