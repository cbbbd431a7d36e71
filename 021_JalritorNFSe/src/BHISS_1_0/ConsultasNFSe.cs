using Evvavex.Util;
using Jalritor.NFS_e.BHISS_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.BHISS_1_0
{
    /// <summary>
    /// Runs the status, by-receipt and by-batch queries for this city's service. Each request is
    /// serialized to a file in the query folder, reloaded and sent, and the reply updates the
    /// invoice passed in.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// Preenche o servicoNfse para os métodos de internos da classe. 
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        #region PROCESSAMENTO
        /// <summary>
        /// Consulta situacao do lote informado na nfse
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region SALVA XML
            //Atribui as informações da nfse para o objeto que será escrito
            ConsultarSituacaoLoteRpsEnvio consultar = Gera_SituacaoLote(nfse);
            //Nome do arquivo que será salvo do XML, será o número da nota que será gerado.
            string NomeArquivo = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            //Pega o caminho da pasta de acordo com o cliente selecionado
            string fullPath = path_Arquivos.NFSe_Consulta + @"\" + NomeArquivo;
            //Serializa o XML para trabalhar com o objeto
            XmlSerializer xs = new XmlSerializer(typeof(ConsultarSituacaoLoteRpsEnvio));
            // FileMode.Create overwrites any earlier file with the same name. The name comes only
            // from invoice number and company, so repeated queries for one invoice reuse it.
            Stream stream = new FileStream(fullPath, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, Encoding.UTF8);
            // The serializer writes straight to the stream with its own default encoding and an
            // XML declaration, which becomes the first child node when the file is reloaded.
            xs.Serialize(stream, consultar);
            stream.Close();
            #endregion
            #region VALIDAÇÃO E ENVIO 
            // The file is read back and the reloaded document is what gets transmitted, so the
            // text sent is whatever is on disk after the character substitution below.
            if (File.Exists(fullPath))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(fullPath);
                //Altera os caracteres especiais como & por &amp; para poder passar na validação do xsd.
                xmlDoc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xmlDoc.Save(fullPath);
                Transmissao trans = new Transmissao(_servicoNfse, certificado);
                // This call can trigger further queries through the reply processor, so the
                // invoice may already hold the result of a by-receipt query when it returns.
                string XMLRetorno = trans.ConsultarSituacaoLoteRpsEnvio(xmlDoc);
                // The request file is deleted only after the reply has been processed without an
                // exception. If sending or processing throws, the file stays in the query folder.
                ProcessaRetorno_SituacaoLote(XMLRetorno, nfse, certificado, path_Arquivos);
                //Por padrão apaga o arquivo da pasta assim que efetuar o envio e receber o retorno.
                File.Delete(fullPath);
            }
            #endregion
        }

        /// <summary>
        /// Processa XML de retorno da Prefeitura da consulta situacão do lote
        /// </summary>
        /// <param name="xmlRetorno">XML retornado da Prefeiutura</param>
        /// <param name="nfse">Nota Fiscal</param>
        /// <param name="certificado">Certificado digital do emitente da NFSe</param>       
        /// <param name="path_Arquivos">Caminho para os arquivos do XML da nota fiscal</param> 
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Unwanted characters are stripped from the reply before parsing, because LoadXml
            // throws on malformed text.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument retornoXmlDoc = new XmlDocument();
            retornoXmlDoc.LoadXml(xmlRetorno);

            // Only the first Situacao element is read. An unrecognised value leaves Situacao and
            // SituacaoInfo unchanged.
            if (retornoXmlDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                //1 – Não Recebido;
                //2 – Não Processado;
                //3 – Processado com Erro;
                //4 – Processado com Sucesso;
                //5 – Cancelado.

                string situacao = retornoXmlDoc.GetElementsByTagName("Situacao")[0].InnerText;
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
                    // A processed batch is followed at once by a query by receipt, which replaces
                    // status, number and values with the issued invoice's data.
                    case "4":
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        //Efetua a consulta da nota através da RPS
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                    // A cancelled batch is given the same success status as case 4 and is then
                    // queried by receipt, so the final state comes from that query.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        //Efetua a consulta da nota através da RPS
                        ConsultaNFSe consulta2 = new ConsultaNFSe();
                        consulta2.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // Error replies can arrive together with Situacao. Messages are appended to the
            // SituacaoInfo already set above, one per line.
            if (retornoXmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {

                string Codigo = string.Empty; ;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                for (int i = 0, f = retornoXmlDoc.GetElementsByTagName("Codigo").Count; i < f; i++)
                {
                    Codigo = retornoXmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    // Codigo and Mensagem are paired by position, so the reply must hold as many
                    // Mensagem elements as Codigo elements.
                    Mensagem = retornoXmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;

                    // When any Correcao exists, one is expected per Codigo at the same index. When
                    // none exist, the text stays empty.
                    if (retornoXmlDoc.GetElementsByTagName("Correcao").Count > i)
                        Correcao = retornoXmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo, Mensagem, Correcao);
                }

                // Only the last code in the reply decides the checks below. Earlier codes only add
                // to the message text.
                if (Codigo.Equals("E92"))
                {
                    // This replaces the accumulated error text, because this code means the batch
                    // has not been converted yet, not that it failed.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //4 – Processado com Sucesso
                if (Codigo.Equals("E10") || Codigo.Equals("E010"))
                {
                    // Lote processado com sucesso.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    //Efetua a consulta da nota através da RPS
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            else
            {
                // If the reply has no error code, no invoice and the status left by an earlier step
                // is error, the batch itself is queried. That query's reply comes back to this
                // method, so each round trip goes through here again.
                if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro && retornoXmlDoc.GetElementsByTagName("InfNfse").Count > 0)
                {
                    ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
                }
                else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                {
                    //Efetua a consulta do lote RPS
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Atribui os parametros para consultar situação do rps
        /// </summary>
        /// <param name="nfse">Dados da nota fiscal</param>
        /// <returns></returns>
        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            ConsultarSituacaoLoteRpsEnvio consultar = new ConsultarSituacaoLoteRpsEnvio();

            tcIdentificacaoPrestador prestador = consultar.Prestador = new tcIdentificacaoPrestador();
            consultar.Protocolo = nfse.NumeroProtocolo;
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            string InscricaoMunicipal = "0";
            // A blank municipal registration is sent as "0", so the required element is never
            // empty.
            InscricaoMunicipal = !string.IsNullOrWhiteSpace(nfse.Emi_Inscricao_Municipal) ? nfse.Emi_Inscricao_Municipal : InscricaoMunicipal;
            prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();

            return consultar;
        }
        #endregion        

        #region PROCESSAMENTO
        /// <summary>
        /// Efetua a consulta de NFSe
        /// </summary>
        /// <param name="nfse">Dadosa da nota fiscal</param>
        /// <param name="certificado">certificado digital</param>
        /// <param name="path_Arquivos">caminho para armazenar os arquivos</param>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region SALVA XML
            //Atribui as informações da nfse para o objeto que será escrito
            ConsultarNfseRpsEnvio gerado = Gera_NFSePorRPS(nfse);
            //Nome do arquivo que será salvo do XML, será o número da nota que será gerado.
            string NomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            //Pega o caminho da pasta de acordo com o cliente selecionado
            string fullPath = path_Arquivos.NFSe_Consulta + @"\" + NomeArquivo;
            //Serializa o XML para trabalhar com o objeto
            XmlSerializer xs = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream stream = new FileStream(fullPath, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, Encoding.UTF8);
            xs.Serialize(stream, gerado);
            stream.Close();
            #endregion
            #region VALIDAÇÃO E ENVIO 
            if (File.Exists(fullPath))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(fullPath);
                //Altera os caracteres especiais como & por &amp; para poder passar na validação do xsd.
                xmlDoc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xmlDoc.Save(fullPath);
                Transmissao trans = new Transmissao(_servicoNfse, certificado);
                string XMLRetorno = trans.ConsultarNFSeRpsEnvio(xmlDoc);
                ProcessaRetorno_NFSePorRPS(XMLRetorno, nfse, path_Arquivos);
                //Por padrão apaga o arquivo da pasta assim que efetuar o envio e receber o retorno.
                File.Delete(fullPath);
            }
            #endregion
        }

        /// <summary>
        /// Processa XML de retorno da Prefeitura da consulta da NFSe
        /// </summary>
        /// <param name="xmlRetorno">XML retornado da Prefeiutura</param>
        /// <param name="nfse">Nota Fiscal</param>
        /// <param name="path_Arquivos">Caminho para os arquivos do XML da nota fiscal</param>  
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument retornoXmlDoc = new XmlDocument();
            retornoXmlDoc.LoadXml(xmlRetorno);

            //Situação é Erro na Nfse por Lote
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (retornoXmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfse = XMLHelper.FindNode(retornoXmlDoc.ChildNodes, "InfNfse");
                if (infNfse != null)
                {
                    // The customer check protects against a receipt number that was already used
                    // for another invoice. The service would return that other invoice under the
                    // same number.
                    XmlNode identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        XmlNode cpfCnpj = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpj != null)
                        {
                            String CpfCnpjTomador = String.Empty;
                            XmlNode cpf = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!String.IsNullOrEmpty(cpf.InnerText))
                                    CpfCnpjTomador = cpf.InnerText;
                            }
                            // If a reply carries both Cpf and Cnpj, the Cnpj wins, because it is
                            // read second.
                            XmlNode cnpj = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!String.IsNullOrEmpty(cnpj.InnerText))
                                    CpfCnpjTomador = cnpj.InnerText;
                            }
                            if (!String.IsNullOrEmpty(CpfCnpjTomador))
                            {
                                // The comparison is a plain string match, so the stored customer
                                // document must use the same digits-only format as the reply.
                                if (!CpfCnpjTomador.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // The first Numero child of InfNfse is the issued invoice number. An empty
                    // value keeps any number already stored.
                    string numeroNFSe = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The full reply is kept here, before the document below is reduced to the Nfse
                // element.
                nfse.RetornoXML = xmlRetorno;

                if (retornoXmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = retornoXmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (retornoXmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outrasInformacoes = retornoXmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The check stops a repeated query from appending the same text twice. It
                    // expects MensagemAdicional to be non-null.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);

                    nfse.OutrasInformacoes = outrasInformacoes;
                    // For this service the link is taken from OutrasInformacoes, so link and other
                    // information hold the same text.
                    nfse.LinkNfse = outrasInformacoes;
                }

                // The file name uses the invoice number set above. If no number came back, it is
                // built from whatever number was stored before.
                string nomeArquivoNfse = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string fullPathNfseXML = path_Arquivos.NFSe_Distribuicao + @"\" + nomeArquivoNfse;
                string nfseXML = string.Empty;

                if (retornoXmlDoc.GetElementsByTagName("Nfse").Count > 0)
                    nfseXML = retornoXmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(nfseXML))
                {
                    // This reloads the document with only the Nfse element. The tax values below
                    // are then read from the issued invoice, not from the whole reply. If no Nfse
                    // element exists, they are read from the full reply.
                    retornoXmlDoc.LoadXml(nfseXML);
                    retornoXmlDoc.Save(fullPathNfseXML);
                }

                // Each value is updated only when its tag exists, so a missing tag keeps the
                // previous amount.
                if (retornoXmlDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(retornoXmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (retornoXmlDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(retornoXmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (retornoXmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(retornoXmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (retornoXmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(retornoXmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
            else
            {
                // A reply without InfNfse is treated as a failure, even when it carries error
                // codes, and those codes are not copied to the invoice.
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Atribui os parametros para consultar relação de notas fiscais de acordo com RPS
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio consultar = new ConsultarNfseRpsEnvio();           

            tcIdentificacaoPrestador prestador = consultar.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            string InscricaoMunicipal = "0";
            InscricaoMunicipal = !string.IsNullOrWhiteSpace(nfse.Emi_Inscricao_Municipal) ? nfse.Emi_Inscricao_Municipal : InscricaoMunicipal;
            prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();            

            tcIdentificacaoRps IdentificacaoRps = consultar.IdentificacaoRps = new tcIdentificacaoRps();
            long nRPS = 0;
            // A non-numeric receipt number is sent as "0". The round trip also drops leading
            // zeros, so "00042" is sent as "42".
            nRPS = Int64.TryParse(nfse.NumeroRPS, out nRPS) ? nRPS : 0;
            IdentificacaoRps.Numero = nRPS.ToString();
            IdentificacaoRps.Serie = nfse.SerieRPS;
            // Throws if the receipt type is not an integer from -128 to 127.
            IdentificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultar;
        }


        /// <summary>
        /// Efetua a consulta do lote RPS
        /// </summary>
        /// <param name="nfse">Dadosa da nota fiscal</param>
        /// <param name="certificado">certificado digital</param>
        /// <param name="path_Arquivos">caminho para armazenar os arquivos</param>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region SALVA XML
            //Atribui as informações da nfse para o objeto que será escrito
            ConsultarLoteRpsEnvio gerado = Gera_LoteRPS(nfse);
            //Nome do arquivo que será salvo do XML, será o número da nota que será gerado.
            string NomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            //Pega o caminho da pasta de acordo com o cliente selecionado
            string fullPath = path_Arquivos.NFSe_Consulta + @"\" + NomeArquivo;
            //Serializa o XML para trabalhar com o objeto
            XmlSerializer xs = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream stream = new FileStream(fullPath, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, Encoding.UTF8);
            xs.Serialize(stream, gerado);
            stream.Close();
            #endregion
            #region VALIDAÇÃO E ENVIO 
            if (File.Exists(fullPath))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(fullPath);
                //Altera os caracteres especiais como & por &amp; para poder passar na validação do xsd.
                xmlDoc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xmlDoc.Save(fullPath);
                Transmissao trans = new Transmissao(_servicoNfse, certificado);
                string XMLRetorno = trans.ConsultarLoteRPSEnvio(xmlDoc);
                ProcessaRetorno_SituacaoLote(XMLRetorno, nfse, certificado, path_Arquivos);
                //Por padrão apaga o arquivo da pasta assim que efetuar o envio e receber o retorno.
                File.Delete(fullPath);
            }
            #endregion
        }

        /// <summary>
        /// Atribui os parametros para consultar o lote RPS de acordo com o protocolo
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio consultar = new ConsultarLoteRpsEnvio();          

            tcIdentificacaoPrestador prestador = consultar.Prestador = new tcIdentificacaoPrestador();
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            string InscricaoMunicipal = "0";
            InscricaoMunicipal = !string.IsNullOrWhiteSpace(nfse.Emi_Inscricao_Municipal) ? nfse.Emi_Inscricao_Municipal : InscricaoMunicipal;
            prestador.InscricaoMunicipal = InscricaoMunicipal.ToString();

            consultar.Protocolo = nfse.NumeroProtocolo;           

            return consultar;
        }
        #endregion
    }
}
