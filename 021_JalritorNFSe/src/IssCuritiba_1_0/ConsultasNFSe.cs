using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.Util.API;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssCuritiba_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Xml;
using System.Linq;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using System.Text;

namespace Jalritor.NFS_e.IssCuritiba_1_0
{
    /// <summary>
    /// Classe para gestão das consultas de NFSe na estrutura de XML IssCuritiba
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        { }

        #region Consultar_SituacaoLote
        /// <summary>
        /// Método utilizado para consultar a situação de um lote de RPS.
        /// </summary>
        /// <param name="nfse">Entidade contendo os dados da nota para consultar.</param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The request is built from NumeroProtocolo, so the lot must already have been sent
            // and a protocol number stored on the invoice before this runs.
            ConsultarSituacaoLoteRpsEnvio cancelarEnvio = Gera_SituacaoLote(nfse);

            // The file name carries the note number and company code, so two concurrent lookups
            // for the same note and company write to the same file.
            string nomeArquivo = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string localArquivo = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            //Gerar o arquivo xml para envio da solicitação de consulta
            XmlSerializer x = new XmlSerializer(typeof(ConsultarSituacaoLoteRpsEnvio));
            Stream fs = new FileStream(localArquivo, FileMode.Create);
            StreamWriter write = new StreamWriter(fs, Encoding.UTF8);
            x.Serialize(fs, cancelarEnvio);
            fs.Close();

            //Eliminar palavras não aceitas nativamente pelo serviço.
            if (File.Exists(localArquivo))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(localArquivo);

                // These are plain text replacements on the serialized XML, so they only match if
                // the serializer writes the namespace declarations in exactly this form; a
                // different prefix or quoting leaves them in place.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns=\"http://srv2-isscuritiba.curitiba.pr.gov.br/iss/nfse.xsd\"", "");

                // ChildNodes[1] assumes the XML declaration is node 0 and the request root is node
                // 1; a document saved without a declaration would make this index point past the
                // root.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                xmlDoc.Save(localArquivo);

                //Realiza a chamada para o método que fará a transmissão para a prefeitura e trará a resposta (não tipada)
                //na variável consultaRetorno

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string consultaRetorno = transmissao.ConsultarSituacaoLoteRpsEnvio(xmlDoc);

                // The reply is processed before the temporary request file is deleted, so if
                // processing throws, the request file stays in the query folder.
                ProcessaRetorno_SituacaoLote(consultaRetorno, nfse, certificado, path_Arquivos);

                File.Delete(localArquivo);
            }
        }

        /// <summary>
        /// Método que processa o retorno da prefeitura à consulta de situação do lote de RPS
        /// </summary>
        /// <param name="xmlRetorno"></param>
        /// <param name="nfse"></param>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            // Only the first Situacao element is read; codes outside 1 to 5 leave Situacao and
            // SituacaoInfo unchanged.
            if (xmlRet.GetElementsByTagName("Situacao").Count > 0)
            {
                string CodSituacao = xmlRet.GetElementsByTagName("Situacao")[0].InnerText;

                switch (CodSituacao)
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
                        //Após atualização de situação de lote, sempre que processado com sucesso, 
                        //será realizado a consulta da NFSe para ter todos os dados do retorno.
                        ConsultaNFSe consultaNfse = new ConsultaNFSe();
                        // This follow-up lookup runs while the status is still being decided, and
                        // the error-code block below can overwrite SituacaoInfo afterwards.
                        consultaNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // A cancelled invoice (code 5) is still marked as processed successfully,
                        // so the follow-up lookup can fill in its number and values.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        //Após atualização de situação de lote, sempre que processado com sucesso, 
                        //será realizado a consulta da NFSe para ter todos os dados do retorno.
                        ConsultaNFSe consultaNfse2 = new ConsultaNFSe();
                        consultaNfse2.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // Verifica se retornou alguma mensagem de código de validação pela prefeitura
            if (xmlRet.GetElementsByTagName("Codigo").Count > 0)
            {
                string Codigo = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                // Codigo, Mensagem and Correcao are matched by position, which assumes the reply
                // has one Mensagem for every Codigo; a Codigo past the last Correcao gets an empty
                // correction.
                for (int i = 0, length = xmlRet.GetElementsByTagName("Codigo").Count; i < length; i++)
                {
                    Codigo = xmlRet.GetElementsByTagName("Codigo")[i].InnerText;
                    Mensagem = xmlRet.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;

                    if (xmlRet.GetElementsByTagName("Correcao").Count > i)
                        Correcao = xmlRet.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo, Mensagem, Correcao);
                }

                // Only the last code in the list decides the override, so E92 or E10 earlier in a
                // list of several messages has no effect here.
                if (Codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    // This replaces the whole message text built in the loop above, so the
                    // collected error messages are lost for E92.
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 and E010 both lead to the success path. The text and status set by the loop
                // are replaced and the full invoice is fetched.
                if (Codigo.Equals("E10") || Codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    //Após atualização de situação de lote, sempre que processado com sucesso, 
                    //será realizado a consulta da NFSe para ter todos os dados do retorno.
                    ConsultaNFSe consultaNfse = new ConsultaNFSe();
                    consultaNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
        }

        /// <summary>
        /// The builder only fills the provider and the protocol; no RPS data is sent for a lot
        /// status lookup.
        /// </summary>
        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            ConsultarSituacaoLoteRpsEnvio envio = new ConsultarSituacaoLoteRpsEnvio();
            tcIdentificacaoPrestador prestador = envio.Prestador = new tcIdentificacaoPrestador();

            envio.Protocolo = nfse.NumeroProtocolo;
            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return envio;
        }
        #endregion

        #region Consultar_NFSePorRPS
        /// <summary>
        /// Método utilizado para consultar uma NFSe através dos Numéros de seu RPS.
        /// </summary>
        /// <param name="nfse">Entidade contendo os dados da nota a ser consultada.</param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio envio = Gera_NFSePorRPS(nfse);

            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string localArquivo = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            XmlSerializer x = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream fs = new FileStream(localArquivo, FileMode.Create);
            StreamWriter write = new StreamWriter(fs, Encoding.UTF8);
            x.Serialize(fs, envio);
            fs.Close();

            //Eliminar palavras não aceitas nativamente pelo serviço.
            if (File.Exists(localArquivo))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(localArquivo);

                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns=\"http://srv2-isscuritiba.curitiba.pr.gov.br/iss/nfse.xsd\"", "");

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                xmlDoc.Save(localArquivo);

                //Realiza a chamada para o método que fará a transmissão para a prefeitura e trará a resposta (não tipada)
                //na variável consultaRetorno
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string consultaRetorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);

                ProcessaRetorno_NFSePorRPS(consultaRetorno, nfse, path_Arquivos);

                File.Delete(localArquivo);
            }
        }

        /// <summary>
        /// Método que processa o retorno da prefeitura a consulta da NFSE
        /// </summary>
        /// <param name="xmlRetorno"></param>
        /// <param name="nfse"></param>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);

            // The status starts as error and only becomes success once InfNfse is found, so a
            // reply without it never leaves the previous status in place.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlRet.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode infNfseNode = XMLHelper.FindNode(xmlRet.ChildNodes, "InfNfse");
                if (infNfseNode != null)
                {
                    XmlNode identificaoTomadorNode = XMLHelper.FindNode(infNfseNode.ChildNodes, "IdentificacaoTomador");

                    if (identificaoTomadorNode != null)
                    {
                        XmlNode CpfCnpjNode = XMLHelper.FindNode(identificaoTomadorNode.ChildNodes, "CpfCnpj");

                        if (CpfCnpjNode != null)
                        {
                            string CpfCnpjRetorno = string.Empty;

                            XmlNode cpfNode = XMLHelper.FindNode(CpfCnpjNode.ChildNodes, "Cpf");
                            if (cpfNode != null)
                                if (!string.IsNullOrEmpty(cpfNode.InnerText))
                                    CpfCnpjRetorno = cpfNode.InnerText;

                            XmlNode cnpjNode = XMLHelper.FindNode(CpfCnpjNode.ChildNodes, "Cnpj");
                            if (cnpjNode != null)
                                if (!string.IsNullOrEmpty(cnpjNode.InnerText))
                                    CpfCnpjRetorno = cnpjNode.InnerText;

                            // A taker CPF/CNPJ that differs from the invoice's client means the
                            // RPS number and series were already used for another note. The Cnpj
                            // check runs after the Cpf check, so when both are filled the Cnpj
                            // value is the one compared.
                            if (!string.IsNullOrEmpty(CpfCnpjRetorno))
                                if (!CpfCnpjRetorno.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                        }
                    }

                    // FindNode is called on InfNfse without a null check, so a reply with InfNfse
                    // but no Numero child raises a null reference here.
                    string NumeroNFSeRetorno = XMLHelper.FindNode(infNfseNode.ChildNodes, "Numero").InnerText;

                    if (!string.IsNullOrEmpty(NumeroNFSeRetorno))
                        nfse.NumeroNFSe = NumeroNFSeRetorno;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (xmlRet.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRet.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlRet.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string str = xmlRet.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The text is appended only when it is not already present, so repeated
                    // lookups do not duplicate it in MensagemAdicional. This assumes
                    // MensagemAdicional is not null.
                    if (!nfse.MensagemAdicional.Contains(str))
                        nfse.MensagemAdicional += string.Format(" {0}", str);

                    nfse.OutrasInformacoes = str;
                    nfse.LinkNfse = str;
                }

                //Salvar o XML de distribuição retornado pela prefeitura
                string xmlNomeDistribuicao = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // The distribution file name uses NumeroNFSe as just updated from the reply, so an
                // empty number in the reply keeps the earlier value in the name.
                string xmlLocalDistribuicao = path_Arquivos.NFSe_Distribuicao + "\\" + xmlNomeDistribuicao;

                string strNfe = string.Empty;
                if (xmlRet.GetElementsByTagName("Nfse").Count > 0)
                    strNfe = xmlRet.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(strNfe))
                {
                    // This reloads xmlRet with only the Nfse element, so the tax value lookups
                    // below search that fragment and no longer the whole reply.
                    xmlRet.LoadXml(strNfe);
                    xmlRet.Save(xmlLocalDistribuicao);
                }

                // Preenche os valores calculados pela prefeitura.
                // Se a prefeitura não calcular ou a cidades não estiver mapeada para pegar os valores, ficará com os valores preenchidos pelo portal.
                // Ven_BaseCalculo, Ven_ValorTotalLiquido, Canc_PIS, Canc_COFINS, Canc_IR, Canc_INSS, Canc_CSLL, Canc_Aliquota, Canc_ValorIss, 
                if (xmlRet.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlRet.GetElementsByTagName("Aliquota")[0].InnerText);
                    // The reply gives the rate as a fraction and it is stored as a percentage, for
                    // example 0.05 becomes 5.
                    nfse.Ret_Aliquota = nfse.Ret_Aliquota * 100;
                }

                if (xmlRet.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlRet.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xmlRet.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlRet.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xmlRet.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlRet.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
            else
            {
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio envio = new ConsultarNfseRpsEnvio();
            tcIdentificacaoPrestador prestador = envio.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            tcIdentificacaoRps identificaoRps = envio.IdentificacaoRps = new tcIdentificacaoRps();
            long NumeroRPS = 0;
            // A RPS number that cannot be parsed is sent as 0 rather than failing. Parsing also
            // drops leading zeros, so "00123" is sent as "123".
            NumeroRPS = long.TryParse(nfse.NumeroRPS, out NumeroRPS) ? NumeroRPS : 0;
            identificaoRps.Numero = NumeroRPS.ToString();
            identificaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws when TipoRPS does not convert to a value from -128 to 127.
            identificaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return envio;
        }

        #endregion

        #region Consultar_LoteRPS
        /// <summary>
        /// Método utilizado para consultar um lote de RPS.
        /// </summary>
        /// <param name="nfse">Entidade contendo os dados da nota para consultar.</param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio cancelarEnvio = Gera_LoteRPS(nfse);

            // Unlike the other file names, this one has no underscore between "rps" and the note
            // number.
            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string localArquivo = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;

            //Gerar o arquivo xml para envio da solicitação de consulta
            XmlSerializer x = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream fs = new FileStream(localArquivo, FileMode.Create);
            StreamWriter write = new StreamWriter(fs, Encoding.UTF8);
            x.Serialize(fs, cancelarEnvio);
            fs.Close();

            //Eliminar palavras não aceitas nativamente pelo serviço.
            if (File.Exists(localArquivo))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(localArquivo);

                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns=\"http://srv2-isscuritiba.curitiba.pr.gov.br/iss/nfse.xsd\"", "");

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                xmlDoc.Save(localArquivo);

                //Realiza a chamada para o método que fará a transmissão para a prefeitura e trará a resposta (não tipada)
                //na variável consultaRetorno

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string consultaRetorno = transmissao.ConsultarLoteRPSEnvio(xmlDoc);

                // A lot lookup reply carrying the issued notes is read with the NFSe handler;
                // any other reply goes through the lot status handler, with the same Situacao and
                // error-code rules.
                if (consultaRetorno.Contains("InfNfse"))
                    ProcessaRetorno_NFSePorRPS(consultaRetorno, nfse, path_Arquivos);
                else
                    ProcessaRetorno_SituacaoLote(consultaRetorno, nfse, certificado, path_Arquivos);

                File.Delete(localArquivo);
            }
        }

        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio envio = new ConsultarLoteRpsEnvio();
            tcIdentificacaoPrestador prestador = envio.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            envio.Protocolo = nfse.NumeroProtocolo;

            return envio;
        }
        #endregion

    }
}
