/*
 * Queries the municipal NFS-e service for the state of a submitted batch, or for a note found by
 * its RPS, and copies what comes back onto the CAD_NFSe object. Both queries follow the same
 * pipeline: build a request object, serialize it to a temporary XML file in the query folder,
 * reload it, substitute characters and save it again, send it through Transmissao, parse the
 * reply, then delete the file. Consultar_SituacaoLote simply reuses the batch query. When a batch
 * reply reports a processed note (situação 4 or 5, or code E10/E010), a follow-up query by RPS is
 * issued through ConsultaNFSe.Consultar. The nfse object is the shared state: each reply processor
 * overwrites Situacao and SituacaoInfo and fills the Ret_ values, and the by-RPS processor also
 * writes the returned note XML to the distribution folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NotaRecife_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.NotaRecife_1_0 {
    /// <summary>
    /// Overrides the query operations of Consultas; the _servicoNfse value from the base class is
    /// handed to Transmissao, which takes each endpoint URL from it.
    /// </summary>
    class ConsultasNFSe : Consultas {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe) {

        }
        /// <summary>
        /// The temporary file name depends only on NumeroNota and CodEmpresas, so repeated queries
        /// for the same note and company reuse and overwrite one path; File.Delete runs only when
        /// transmission and processing return without throwing.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {

            //Cria o RPS
            var consultarLoteRpsEnvio = Gera_LoteRPS(nfse);
            
            //Gera o nome e o caminho para salvar o xml
            string strnome = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string strarq = path_Arquivos.NFSe_Consulta + @"\" + strnome;

            //Gera o arquivo XML
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream stream = new FileStream(strarq, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, System.Text.Encoding.UTF8);
            // The request is serialized straight into the FileStream, which is closed before
            // XmlDocument.Load reopens the same path.
            serializer.Serialize(stream, consultarLoteRpsEnvio);
            stream.Close();

            if (File.Exists(strarq)) {  //Verifico se existe o arquivo para enviar.
                //Envia o Arquivo e o certificado digital                
                XmlDocument arqXML = new XmlDocument();
                arqXML.PreserveWhitespace = false;
                arqXML.Load(strarq);
                // ChildNodes[1] is taken as the root element because ChildNodes[0] is the XML
                // declaration that XmlSerializer writes; the substituted text is saved back so the
                // file matches what is sent.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(arqXML.ChildNodes[1].ChildNodes);
                arqXML.Save(strarq);

                //Transmite para a prefeitura
                var transmissao = new Transmissao(_servicoNfse, certificado);
                string strRetorno = transmissao.ConsultarLoteRPSEnvio(arqXML);

                // The certificate and paths are passed on because a processed batch triggers a
                // second, by-RPS query from inside the processor.
                ProcessaRetorno_SituacaoLote(strRetorno, nfse, certificado, path_Arquivos);

                //Deleta o Arquivo
                File.Delete(strarq);
            }
        }
        /// <summary>
        /// Reads the batch reply in three independent passes (situação, error list, values), so one
        /// reply can set a status and then have it replaced or extended by its error codes.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmldoc = new XmlDocument();
            xmldoc.LoadXml(xmlRetorno);

            // Only the first Situacao element is used; a value outside 1 to 5 leaves Situacao and
            // SituacaoInfo as they were. Both 4 and 5 map to Processado_Com_Sucesso and then query
            // the note by RPS.
            if (xmldoc.GetElementsByTagName("Situacao").Count > 0) {
                string strSituacao = xmldoc.GetElementsByTagName("Situacao")[0].InnerText;
                switch (strSituacao) {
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
                        var servico = new ConsultaNFSe();
                        servico.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        var servico1 = new ConsultaNFSe();
                        servico1.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // SituacaoInfo is appended to, not reset, so any text from the situação switch stays
            // in front. Example: Situacao 3 with two codes yields "3 – Processado com Erro"
            // followed directly by "Erro:… | Mensagem:… | Correção:…", a line break, then the
            // second error. Each Codigo needs a Mensagem at the same index.
            if (xmldoc.GetElementsByTagName("Codigo").Count > 0) {
                //Com erro
                string strCodigo = string.Empty;
                string strMensagem = string.Empty;
                string strCorrecao = string.Empty;
                // Codigo, Mensagem and Correcao are matched by position. Correcao is read only
                // for indexes that have one; otherwise it stays empty.
                for (int i = 0, j = xmldoc.GetElementsByTagName("Codigo").Count; i < j; i++) {
                    strCodigo = xmldoc.GetElementsByTagName("Codigo")[i].InnerText;
                    strMensagem = xmldoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    strCorrecao = string.Empty;
                    if (xmldoc.GetElementsByTagName("Correcao").Count > i)
                        strCorrecao = xmldoc.GetElementsByTagName("Correcao")[i].InnerText;
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", strCodigo, strMensagem, strCorrecao);
                }
                // strCodigo holds the last code read by the loop, so only the last error decides
                // these overrides; E92 or E178 replaces the whole accumulated text and sets
                // Aguardando.
                if (strCodigo.Equals("E92") || strCodigo.Equals("E178")) {
                    //Processado com sucesso
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // E10 and E010 are handled like situação 4: status set to success, then the note
                // is fetched by RPS.
                if (strCodigo.Equals("E10") || strCodigo.Equals("E010")) {
                    //NFSe ja existe no sistema
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    var servico = new ConsultaNFSe();
                    servico.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            // As in the query by receipt, the returned fraction is multiplied by 100.
            if (xmldoc.GetElementsByTagName("Aliquota").Count > 0) {
                nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("Aliquota")[0].InnerText) * 100;
            }
            //Valor do ISS
            if (xmldoc.GetElementsByTagName("ValorIss").Count > 0) {
                // These values are read whatever status was set above, and only the first matching
                // element of each name counts.
                nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("ValorIss")[0].InnerText);
            }
            //Base de cálculo no ISS
            if (xmldoc.GetElementsByTagName("BaseCalculo").Count > 0) {
                nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
            }
            //Valor liquido
            if (xmldoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0) {
                nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
            }
        }
        /// <summary>
        /// The inscrição municipal goes through long and back to text: "00123" becomes "123", and
        /// an empty or non-numeric value becomes "0".
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse) {

            ConsultarLoteRpsEnvio consultarLoteRpsEnvio = new ConsultarLoteRpsEnvio();
            tcIdentificacaoPrestador prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long PrestadorInscricaoMunicipal = 0;
            PrestadorInscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out PrestadorInscricaoMunicipal) ? PrestadorInscricaoMunicipal : 0;

            prestador.InscricaoMunicipal = PrestadorInscricaoMunicipal.ToString();

            consultarLoteRpsEnvio.Prestador = prestador;
            // The batch is identified only by the provider and the protocol number stored on the
            // note.
            consultarLoteRpsEnvio.Protocolo = nfse.NumeroProtocolo;

            return consultarLoteRpsEnvio;
        }

        /// <summary>
        /// Same file pipeline as the batch query, with its own file name prefix; the reply
        /// processor gets no certificate because it makes no further service call.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {
            //Cria o RPS
            var consultarNfseRpsEnvio = Gera_NFSePorRPS(nfse);

            //Gera o nome e o caminho para salvar o xml
            string strnome = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string strarq = path_Arquivos.NFSe_Consulta + @"\" + strnome;

            //Gera o arquivo XML
            XmlSerializer serializer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream stream = new FileStream(strarq, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, System.Text.Encoding.UTF8);
            serializer.Serialize(stream, consultarNfseRpsEnvio);
            stream.Close();

            if (File.Exists(strarq)) {  //Verifico se existe o arquivo para enviar.
                //Envia o Arquivo e o certificado digital                
                XmlDocument arqXML = new XmlDocument();
                arqXML.PreserveWhitespace = false;
                arqXML.Load(strarq);
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(arqXML.ChildNodes[1].ChildNodes);
                arqXML.Save(strarq);

                //Transmite para a prefeitura
                var transmissao = new Transmissao(_servicoNfse, certificado);
                string strRetorno = transmissao.ConsultarNFSeRpsEnvio(arqXML);

                ProcessaRetorno_NFSePorRPS(strRetorno, nfse, path_Arquivos);

                //Deleta o Arquivo
                File.Delete(strarq);
            }
        }
        /// <summary>
        /// Starts from a failed state (Processado_Com_Erro, empty SituacaoInfo) and only switches
        /// to success when the reply contains InfNfse; otherwise it throws, leaving that failed
        /// state on the note.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos) {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmldoc = new XmlDocument();
            xmldoc.LoadXml(xmlRetorno);

            // Consultar NFSe por RPS - Nota existe
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            // Presence is tested anywhere in the reply, but the nodes are then located with
            // XMLHelper.FindNode; if FindNode returns null, the taker check and note number are
            // skipped yet the status still becomes success.
            if (xmldoc.GetElementsByTagName("InfNfse").Count > 0) {
                XmlNode infNfse = XMLHelper.FindNode(xmldoc.ChildNodes, "InfNfse");
                if (infNfse != null) {
                    XmlNode tomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (tomador != null) {
                        XmlNode cpfCnpj = XMLHelper.FindNode(tomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpj != null) {

                            // When both Cpf and Cnpj have text, Cnpj wins. The comparison with
                            // Cli_CPF_CNPJ is an exact string match, so "12.345.678/0001-90" and
                            // "12345678000190" count as different takers and raise the exception.
                            string _cpf = string.Empty;

                            XmlNode cpf = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null) {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    _cpf = cpf.InnerText;
                            }

                            XmlNode cnpj = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null) {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    _cpf = cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(_cpf)) {
                                if (!_cpf.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    //Nota já existente
                    string strNumNfse = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(strNumNfse))
                        nfse.NumeroNFSe = strNumNfse;
                }
                //Monta os dados na NFSe.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                // Keeps the whole cleaned reply, not just the Nfse element written to disk below.
                nfse.RetornoXML = xmlRetorno;

                if (xmldoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmldoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                //Validação do link de visualização.
                if (xmldoc.GetElementsByTagName("OutrasInformacoes").Count > 0) {
                    string strlink = xmldoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // Contains guards against appending the same text again when the note is
                    // queried more than once; MensagemAdicional must not be null here.
                    if (!nfse.MensagemAdicional.Contains(strlink)) //Validação para não duplicar o texto na Mensagem					
                        nfse.MensagemAdicional += string.Format(" {0}", strlink);
                    nfse.OutrasInformacoes = strlink;
                    nfse.LinkNfse = strlink;
                }

                //Fazer separado, pois este retorno nao habilita o download da nfse
                //Grava o arquivo
                string strnome = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // If the reply had no Numero text, NumeroNFSe keeps its previous value and the
                // file name uses it.
                string strarq = path_Arquivos.NFSe_Distribuicao + @"\" + strnome;

                string xmlCompNfse = string.Empty;
                if (xmldoc.GetElementsByTagName("Nfse").Count > 0)
                    xmlCompNfse = (xmldoc.GetElementsByTagName("Nfse")).Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlCompNfse)) {
                    // Reusing xmldoc means the Aliquota, ValorIss, BaseCalculo and
                    // ValorLiquidoNfse lookups below search only the Nfse element when it exists,
                    // and the whole reply otherwise.
                    xmldoc.LoadXml(xmlCompNfse);
                    xmldoc.Save(strarq);
                }

				//Aliquota
                if (xmldoc.GetElementsByTagName("Aliquota").Count > 0) {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("Aliquota")[0].InnerText);
                    nfse.Ret_Aliquota = nfse.Ret_Aliquota * 100; //Necessário múltiplicar por (100, pois o TAG que retorna é de 0.02 e o correto é enviar (2)
                }
                //Valor do ISS
                if (xmldoc.GetElementsByTagName("ValorIss").Count > 0) {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }
                //Base de cálculo no ISS
                if (xmldoc.GetElementsByTagName("BaseCalculo").Count > 0) {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }
                //Valor liquido
                if (xmldoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0) {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmldoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }



            } else {
                // No InfNfse in the reply: the note stays at Processado_Com_Erro with empty
                // SituacaoInfo and the caller receives the exception.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. " +
                    "RPs(Número NF): {0}, Série: {1}. Contate o Suporte!"
                    , nfse.NumeroNota, nfse.SerieRPS));

            }


        }
        /// <summary>
        /// Unlike Gera_LoteRPS, the inscrição municipal is sent exactly as stored, while the RPS
        /// number is normalized through long: "0042" is sent as "42" and non-numeric text as "0".
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse) {

            ConsultarNfseRpsEnvio cancelarNfseEnvio = new ConsultarNfseRpsEnvio();
            tcIdentificacaoPrestador prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            

            cancelarNfseEnvio.Prestador = prestador;

            tcIdentificacaoRps identificacaoRps = new tcIdentificacaoRps();

            long nNumeroRps = 0;

            nNumeroRps = long.TryParse(nfse.NumeroRPS, out nNumeroRps) ? nNumeroRps : 0;

            identificacaoRps.Numero = nNumeroRps.ToString();
            identificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws when TipoRPS is not convertible or lies outside -128 to 127,
            // so a bad type stops the query before any file is written.
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            cancelarNfseEnvio.IdentificacaoRps = identificacaoRps;

            return cancelarNfseEnvio;
        }
        /// <summary>
        /// The situação query and the batch query share one path, request and temporary file name.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
