/*
 * Queries one note through the provider's number-range query, using the note's NumeroNota as both
 * the start and the end of the range. The lot query and the lot-status query go through the same
 * path. Gera_NFSePorRPS builds the request, which is serialized to a temporary file in the query
 * folder. The file is reloaded, has its accented characters replaced, is saved unsigned and is
 * sent with Transmissao.ConsultarNFSeFaixa. ProcessaRetorno_NFSePorRPS then writes status,
 * numbers, verification code, values and the raw response into the CAD_NFSe, and saves the
 * returned Nfse element to the distribution folder. It throws NFSeCustomException when the
 * returned service taker doesn't match, or when the response holds neither InfNfse nor Codigo.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.SystemPro_2_01.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;

namespace Jalritor.NFS_e.SystemPro_2_01
{
    internal class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        /// <summary>
        /// A lot query is answered with the same single-note range query as a query by RPS.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_NFSePorRPS(nfse, certificado, path_Arquivos);
        }

        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseFaixaEnvio consultarNfseFaixaEnvio = Gera_NFSePorRPS(nfse);

            // The name is built from NumeroNota and CodEmpresas, and FileMode.Create below
            // overwrites an earlier file with that name.
            string nomeArquivo = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string issXml = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            #region Serializa e monta o XML           

            //Busca xml a ser enviado e salva na pasta temporariamente
            XmlSerializer serializer = new XmlSerializer(typeof(SystemPro_2_01.Serializacao.ConsultarNfseFaixaEnvio));
            Stream stream = new FileStream(issXml, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);
            serializer.Serialize(stream, consultarNfseFaixaEnvio);
            // Closing here flushes the file so the reload below sees the complete request.
            stream.Close();

            #endregion

            #region Assina e Envia o arquivo xml

            //Checa se XML a ser enviado existe
            if (File.Exists(issXml))
            {
                #region Assinar

                //Cria XmlDocument para manipulação (assinatura)
                XmlDocument xmlDoc = new XmlDocument();

                //Habilita para que as quebras de linha sejam válida para assinatura do documento
                xmlDoc.PreserveWhitespace = false;

                //Carrega o arquivo XML gerado para ser assinado
                xmlDoc.Load(issXml);
                
                //Resolve problemas nos acentos (ç ç â é etc) 
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes); //aplicar somente nodes de referencia

                //Salva XML na pasta temporariamente
                xmlDoc.Save(issXml);

                #endregion

                #region Enviar para prefeitura
               
                //Envia o xml para o WebService da Cidade
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // Unlike cancellation, this request is sent without a signature.
                string consulta = transmissao.ConsultarNFSeFaixa(xmlDoc);

                //Analisa a aplicação das regras de processamento do provedor com base na mensagem de retorno
                ProcessaRetorno_NFSePorRPS(consulta, nfse, path_Arquivos);

                //Deleta o XML temporário
                File.Delete(issXml);

                #endregion
            }
            #endregion
        }

        /// <summary>
        /// Interprets the query response in three branches: a returned note (InfNfse present),
        /// provider error codes (Codigo present), or neither, which throws. The note is first reset
        /// to Processado_Com_Erro with empty SituacaoInfo. Any branch that does not overwrite these
        /// values therefore ends in the error state.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlNfse = new XmlDocument();
            xmlNfse.LoadXml(xmlRetorno);

            //Valida o retorno
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            // The reset also clears SituacaoInfo, so the error loop below starts from empty text
            // instead of appending to an earlier query's messages.
            nfse.SituacaoInfo = "";

            // GetElementsByTagName searches the whole document at any depth, so this detects
            // InfNfse wherever it sits in the response.
            if (xmlNfse.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode xmlNodeInfNfse = XMLHelper.FindNode(xmlNfse.ChildNodes, "InfNfse");
                if (xmlNodeInfNfse != null)
                {
                    #region Valida destinatario
                    // Valida RPS destinatário
                    XmlNode xmlNodeIdTomador = XMLHelper.FindNode(xmlNodeInfNfse.ChildNodes, "IdentificacaoTomador");
                    if (xmlNodeIdTomador != null)
                    {
                        XmlNode xmlNodeTomadorCPFCNPJ = XMLHelper.FindNode(xmlNodeIdTomador.ChildNodes, "CpfCnpj");
                        if (xmlNodeTomadorCPFCNPJ != null)
                        {
                            String cpfCNPJ = String.Empty;

                            XmlNode xmlNodeTomadorCPF = XMLHelper.FindNode(xmlNodeTomadorCPFCNPJ.ChildNodes, "Cpf");
                            if (xmlNodeTomadorCPF != null) { if (!String.IsNullOrEmpty(xmlNodeTomadorCPF.InnerText)) cpfCNPJ = xmlNodeTomadorCPF.InnerText; }

                            XmlNode xmlNodeTomadorCNPJ = XMLHelper.FindNode(xmlNodeTomadorCPFCNPJ.ChildNodes, "Cnpj");
                            // Cnpj is read after Cpf, so when both hold text the Cnpj value wins.
                            if (xmlNodeTomadorCNPJ != null) { if (!String.IsNullOrEmpty(xmlNodeTomadorCNPJ.InnerText)) cpfCNPJ = xmlNodeTomadorCNPJ.InnerText; }

                            if (!String.IsNullOrEmpty(cpfCNPJ))
                            {
                                // The comparison is an exact string match. If the response names a
                                // taker "11122233344" while the note's client is "11122233355",
                                // the RPS number is treated as already used for another note and
                                // an exception stops processing.
                                if (!cpfCNPJ.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(
                                        String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!",
                                        nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }
                    #endregion

                    #region Retorna Numero Nota
                    // A non-empty Numero replaces NumeroNFSe. That value is then used in the
                    // distribution file name further down.
                    var numNfse = XMLHelper.FindNode(xmlNodeInfNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numNfse))
                        nfse.NumeroNFSe = numNfse;
                    #endregion
                }

                #region Resultado
                // Status da Nota Eletrônica > Sucesso(4 - Processado com sucesso)
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                // Success is set whenever an InfNfse tag exists anywhere in the response.
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                #region Retorna XML integral
                //Retorno XML String
                nfse.RetornoXML = xmlRetorno;
                #endregion

                #region Chave de Acesso/Verificação
                // The first CodigoVerificacao is stored. When the note has no NumeroProtocolo yet,
                // this code also becomes the protocol.
                if (xmlNfse.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlNfse.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                //Retorna o Número da Nota gerada pelo site
                if (string.IsNullOrEmpty(nfse.NumeroProtocolo))
                    nfse.NumeroProtocolo = nfse.Codigo_Verificacao;
                #endregion

                #region Retorna as Informações Adicionais
                //Retorna as Informações Adicionais
                //(Usando esta variavel para retorna o link da nota para a prefeitura que não retorna o PDF. Ex: Lins-SP)
                if (xmlNfse.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    // Only the first OutrasInformacoes element is used. The same text is stored
                    // both as OutrasInformacoes and as LinkNfse.
                    string OutrasInformacoes = xmlNfse.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The Contains check keeps repeated queries from appending the same text
                    // twice. New text is added with a leading space.
                    if (!nfse.MensagemAdicional.Contains(OutrasInformacoes))
                        nfse.MensagemAdicional += String.Format(" {0}", OutrasInformacoes);    

                    nfse.OutrasInformacoes = OutrasInformacoes;
                    nfse.LinkNfse = OutrasInformacoes;
                }
                #endregion

                #region Salva XML de Retorno/Autorizado
                //Monta o endereço de onde o DistribuicaoDFe será salvo
                string nomeArquivo = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // Uses the NumeroNFSe just taken from the response, so the file is named after the
                // provider's note number.
                string issXml_processado = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivo;

                //Busca o node de Nfse
                string nfseNode = String.Empty;
                // Only the first Nfse element is kept, as its full OuterXml.
                if (xmlNfse.GetElementsByTagName("Nfse").Count > 0) nfseNode = xmlNfse.GetElementsByTagName("Nfse").Item(0).OuterXml;

                //Abre o xml já existente e salva a partir da Tag Nfse
                if (!String.IsNullOrEmpty(nfseNode))
                {
                    // Reloading replaces the whole document with just the Nfse element. From here
                    // on, the Aliquota, ValorIss, BaseCalculo and ValorLiquidoNfse lookups search
                    // only inside that element. Without an Nfse element they search the full
                    // response.
                    xmlNfse.LoadXml(nfseNode);
                    xmlNfse.Save(issXml_processado);
                }
                #endregion

                #region Retornar valores da nota
                if (xmlNfse.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Each value is read from its first matching element and converted by
                    // ConversorHelper. Missing elements leave the previous value on the note.
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlNfse.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (xmlNfse.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlNfse.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xmlNfse.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlNfse.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xmlNfse.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlNfse.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
                #endregion
                #endregion
            }
            else if (xmlNfse.GetElementsByTagName("Codigo").Count > 0)
            {
                // Declared outside the loop so that, after it ends, codigo holds the last code in
                // the response for the checks below.
                string codigo = String.Empty;
                string mensagem = String.Empty;
                string correcao = String.Empty;

                // Builds one "Erro | Mensagem | Correção" line per Codigo. Mensagem and the
                // optional Correcao are matched to it by position, and Correcao is empty when
                // there are fewer Correcao elements than codes.
                for (int i = 0, ii = xmlNfse.GetElementsByTagName("Codigo").Count; i < ii; i++)
                {
                    codigo = xmlNfse.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlNfse.GetElementsByTagName("Mensagem")[i].InnerText;

                    correcao = string.Empty;
                    if (xmlNfse.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlNfse.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // Only the last code is tested. For E92 or E178 the note becomes Aguardando, and
                // the accumulated error lines are replaced by a single waiting message.
                if (codigo.Equals("E92") || codigo.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // For E10 or E010 only the text changes. Situacao stays Processado_Com_Erro from
                // the reset at the start.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }
            }
            else
            {
                // Reached when the response has neither InfNfse nor Codigo. The note has already
                // been reset to Processado_Com_Erro with empty SituacaoInfo.
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!",
                                        nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// The provider is identified by CPF/CNPJ and municipal registration. More than 11
        /// characters in Emi_CPF_CNPJ selects Cnpj, otherwise Cpf. The range starts and ends at
        /// NumeroNota, so exactly one number is asked for, on page "1".
        /// </summary>
        private ConsultarNfseFaixaEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseFaixaEnvio consultarNfseFaixaEnvio = new ConsultarNfseFaixaEnvio();

            tcIdentificacaoPrestador pres = consultarNfseFaixaEnvio.Prestador = new tcIdentificacaoPrestador();

            tcCpfCnpj prest = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? SystemPro_2_01.Serializacao.ItemChoiceType.Cnpj : SystemPro_2_01.Serializacao.ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            pres.CpfCnpj = prest;
            pres.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            ConsultarNfseFaixaEnvioFaixa faixa = consultarNfseFaixaEnvio.Faixa = new ConsultarNfseFaixaEnvioFaixa();

            faixa.NumeroNfseInicial = nfse.NumeroNota;
            faixa.NumeroNfseFinal = nfse.NumeroNota;
            consultarNfseFaixaEnvio.Pagina = "1";
            return consultarNfseFaixaEnvio;
        }

        /// <summary>
        /// The lot-status query is also answered by the single-note range query.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_NFSePorRPS(nfse, certificado, path_Arquivos);
        }
    }
}
