/*
 * Queries the IssWeb 2.02 NFS-e service for a lot's status and for the NFS-e issued from an RPS,
 * and writes the outcome onto the CAD_NFSe entity passed in. Each query builds a request object
 * from the entity and serializes it to a file in the consultation folder. It reloads that file to
 * replace HTML characters under the root, sends the XmlDocument through Transmissao, parses the
 * reply, and then deletes the file. A lot reply in state 4 or 5, or with error code E10, E010 or
 * E233, starts a further RPS query through ConsultaNFSe, so one call can chain into a second
 * request.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IssWeb_2_02;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssWeb_2_02
{
    /// <summary>
    /// Consultation operations of the IssWeb 2.02 service, as 2.01 has them (the factory's class):
    /// each query serializes the request to a file, sends it through Transmissao and records the
    /// reply on the CAD_NFSe entity.
    /// </summary>
    class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// The service settings go to the base class, and Transmissao later reads them through the
        /// inherited _servicoNfse.
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        { }

        #region Metodos Internos

        /// <summary>
        /// Needs nfse.Emi_CPF_CNPJ to be non-null, because Gera_LoteRPS reads its Length, and needs
        /// the NFSe_Consulta folder to exist so that the FileStream can be created.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio consultarLoteRps = Gera_LoteRPS(nfse);

            // For note 123 of company 7 the name is "consulta_lote_rps123_7.xml", so a repeated
            // query for the same note and company reuses and overwrites one file.
            string arquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoenvio = path_Arquivos.NFSe_Consulta + @"\" + arquivo;

            XmlSerializer serializar = new XmlSerializer((typeof(ConsultarLoteRpsEnvio)));

            // FileMode.Create truncates any leftover file, and the serializer writes straight into
            // fs.
            Stream fs = new FileStream(arquivoenvio, FileMode.Create);
            StreamWriter sx = new StreamWriter(fs, System.Text.Encoding.UTF8);
            serializar.Serialize(fs, consultarLoteRps);
            // Closing the stream releases the file, so Load and Save below can open and rewrite
            // it.
            fs.Close();

            if (File.Exists(arquivoenvio))
            {
                XmlDocument xmldocsigned = new XmlDocument();
                xmldocsigned.PreserveWhitespace = false;
                xmldocsigned.Load(arquivoenvio);

                // With PreserveWhitespace off, index 0 holds the XML declaration that
                // XmlSerializer writes and index 1 holds the request's root element, whose
                // children get the character replacement.
                TextoHelper.SubstituiCaracteresHTML(xmldocsigned.ChildNodes[1].ChildNodes);

                xmldocsigned.Save(arquivoenvio);

                //Chama metodo para realizar envio
                Transmissao TransmitirNFSe = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = TransmitirNFSe.ConsultarLoteRPSEnvio(xmldocsigned);

                // The reply is processed before the send file is removed, so an exception during
                // processing leaves the file on disk.
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(arquivoenvio); //Deleta arquivo de envio. 
            }
        }

        /// <summary>
        /// Faz o tratamento do Retorno(XML), para processar os resultados da consulta do Status do Lote.
        /// </summary>
        /// <param name="xmlRetorno">XML de retorno</param>
        /// <param name="nfse">Entidade com a nota fiscal</param>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Special characters are stripped first, because LoadXml throws on a reply it cannot
            // parse.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno.ToString());

            // Only the first Situacao element in the reply is read, and a reply without one leaves
            // Situacao and SituacaoInfo as they were.
            if (xmlRetornoDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                string situacao = xmlRetornoDoc.GetElementsByTagName("Situacao")[0].InnerText;

                // Values other than "1" to "5" match no case and change nothing on the entity.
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
                        // A lot processed with success is followed straight away by the
                        // NFS-e-by-RPS query, using the same certificate, to fetch the issued
                        // note's data.
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                    case "5":
                        // State 5 records the cancellation only in SituacaoInfo; Situacao gets the
                        // same success value as state 4, and the RPS query runs as well.
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            #region Erros

            if (xmlRetornoDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                int qtdErros = xmlRetornoDoc.GetElementsByTagName("Codigo").Count;

                // The i-th Codigo is paired with the i-th Mensagem and, when present, the i-th
                // Correcao; a missing Correcao leaves that part empty.
                for (int i = 0; i < qtdErros; i++)
                {
                    codigo = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlRetornoDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    if (xmlRetornoDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlRetornoDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    // The first message is appended with no separator, so any situation text set
                    // above runs straight into it, and later messages each start on a new line.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                #region tratamentos de erros específicos de cada municipio

                // After the loop, codigo holds only the last error's code, so only that code is
                // checked here. E92 replaces all of SituacaoInfo with the waiting message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // These codes are treated as a lot that is already processed: the success state is
                // set and the RPS query runs, as in state 4.
                if (codigo.Equals("E10") || codigo.Equals("E010") || codigo.Equals("E233")) //Aguardando NFSe ser convertida, vamos consultar o RPS.
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
                #endregion
            }
            #endregion

            #region Ajustando Retorno.

            // Each value comes from the first element with that tag anywhere in the reply, and a
            // missing tag leaves the entity's earlier value unchanged.
            if (xmlRetornoDoc.GetElementsByTagName("Aliquota").Count > 0)
            {
                nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("Aliquota")[0].InnerText);
            }
            if (xmlRetornoDoc.GetElementsByTagName("ValorIss").Count > 0)
            {
                nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("ValorIss")[0].InnerText);
            }
            if (xmlRetornoDoc.GetElementsByTagName("BaseCalculo").Count > 0)
            {
                nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
            }
            if (xmlRetornoDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
            {
                nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
            }
            #endregion
        }

        /// <summary>
        /// Prepara/Demonta as propriedades do XML de envio para Consultar_LoteRPS
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio Envio = new ConsultarLoteRpsEnvio();

            tcIdentificacaoPrestador Prestador = Envio.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj CpfCnpj = new tcCpfCnpj();
            // More than 11 characters is taken as a CNPJ and anything else as a CPF; for example,
            // the 14 digits "12345678000199" go to Cnpj and the 11 digits "12345678909" go to Cpf.
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                CpfCnpj.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                CpfCnpj.Cpf = nfse.Emi_CPF_CNPJ;
            Prestador.CpfCnpj = CpfCnpj;

            long inscMunField = 0;
            // A municipal registration that does not parse as a long is sent as "0", and parsing
            // drops leading zeros, so "00123" is sent as "123".
            inscMunField = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunField) ? inscMunField : 0;

            Prestador.InscricaoMunicipal = inscMunField.ToString();

            // Besides the provider, the lot request carries only the protocol number that nfse
            // already holds.
            Envio.Protocolo = nfse.NumeroProtocolo;

            return Envio;
        }


        /// <summary>
        /// Same flow as Consultar_LoteRPS, but with the by-RPS request, its own file name and
        /// transmission call, and ProcessaRetorno_NFSePorRPS for the reply.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio consultarLoteRps = Gera_NFSePorRPS(nfse);

            string arquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoenvio = path_Arquivos.NFSe_Consulta + @"\" + arquivo;

            XmlSerializer serializar = new XmlSerializer((typeof(ConsultarNfseRpsEnvio)));

            Stream fs = new FileStream(arquivoenvio, FileMode.Create);
            StreamWriter sx = new StreamWriter(fs, System.Text.Encoding.UTF8);
            serializar.Serialize(fs, consultarLoteRps);
            fs.Close();

            if (File.Exists(arquivoenvio))
            {
                XmlDocument xmldocsigned = new XmlDocument();
                xmldocsigned.PreserveWhitespace = false;
                xmldocsigned.Load(arquivoenvio);

                TextoHelper.SubstituiCaracteresHTML(xmldocsigned.ChildNodes[1].ChildNodes);

                xmldocsigned.Save(arquivoenvio);

                //Chama metodo para realizar envio
                Transmissao TransmitirNFSe = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = TransmitirNFSe.ConsultarNFSeRpsEnvio(xmldocsigned);

                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                File.Delete(arquivoenvio); //Deleta arquivo de envio. 
            }
        }
        /// <summary>
        /// Faz o tratamento do Retorno(XML), para processar os resultados da consulta NFSe por RPS.
        /// </summary>
        /// <param name="xmlRetorno">XML de retorno</param>
        /// <param name="nfse">Entidade com a nota fiscal</param>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno.ToString());

            // The entity starts in the error state with empty info. Only a reply that contains
            // InfNfse raises it to success, and any other reply throws and leaves it in error.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlRetornoDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                // The tag count above shows that InfNfse exists somewhere; XMLHelper.FindNode is
                // what locates the node used below.
                XmlNode infNfse = UtilNfse.XMLHelper.FindNode(((XmlNode)xmlRetornoDoc).ChildNodes, "InfNfse");

                if (infNfse != null)
                {
                    XmlNode identificacaoTomador = UtilNfse.XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");

                    if (identificacaoTomador != null)
                    {
                        XmlNode cpfCnpj = UtilNfse.XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");

                        if (cpfCnpj != null)
                        {
                            string cpfCnpjRetorno = string.Empty;

                            XmlNode cpf = UtilNfse.XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    cpfCnpjRetorno = cpf.InnerText;
                            }

                            // Cnpj is read after Cpf, so when both carry text the Cnpj value is
                            // the one compared.
                            XmlNode cnpj = UtilNfse.XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpjRetorno = cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpjRetorno))
                            {
                                // A borrower document in the reply that differs from Cli_CPF_CNPJ
                                // by exact string match means this RPS number belongs to another
                                // note, and the query fails. For example, a reply Cnpj of "111"
                                // against a client value of "222" throws.
                                if (!cpfCnpjRetorno.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException("Número de RPS: " + nfse.NumeroNota + ", Série: " + nfse.SerieRPS + " já utilizado. Verifique a configuração de numeração da nota!");
                            }
                        }
                    }

                    // An empty Numero keeps the NFS-e number the entity already had.
                    string numeroNota = UtilNfse.XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;

                    if (!string.IsNullOrEmpty(numeroNota))
                        nfse.NumeroNFSe = numeroNota;
                }
                // The success state is set once InfNfse is counted, even if FindNode returned null
                // above.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;
                if (xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;
                if (xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string valorOutrasInformacoes = xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The text is appended to MensagemAdicional, with a leading space, only when
                    // it is not already there, so repeated queries do not repeat it. The same
                    // value also fills OutrasInformacoes and LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(valorOutrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", valorOutrasInformacoes);

                    nfse.OutrasInformacoes = valorOutrasInformacoes;

                    nfse.LinkNfse = valorOutrasInformacoes;
                }

                // The name uses NumeroNFSe as just updated; for example, NFSe 456 of company 7 is
                // saved as "NFSe_456_7.xml" in the distribution folder.
                string arquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string pathDestino = path_Arquivos.NFSe_Distribuicao + @"\" + arquivo;

                string VAL_XML_EXTRAIDO = string.Empty;
                if (xmlRetornoDoc.GetElementsByTagName("Nfse").Count > 0)
                    VAL_XML_EXTRAIDO = xmlRetornoDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(VAL_XML_EXTRAIDO))
                {
                    // Reloading replaces the whole reply with just the Nfse element, so the value
                    // reads below search that element only. When no Nfse element exists, they
                    // search the full reply.
                    xmlRetornoDoc.LoadXml(VAL_XML_EXTRAIDO);
                    xmlRetornoDoc.Save(pathDestino);
                }

                #region Ajustando Retorno.

                if (xmlRetornoDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                }
                if (xmlRetornoDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }
                if (xmlRetornoDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }
                if (xmlRetornoDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlRetornoDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
                #endregion
            }
            else
            {
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): " + nfse.NumeroNota + ", Série: " + nfse.SerieRPS + ". Contate o Suporte!");
            }
        }

        /// <summary>
        /// Prepara/Demonta as propriedades do XML de envio para Consultar_NFSePorRPS
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio Envio = new ConsultarNfseRpsEnvio();

            tcIdentificacaoPrestador Prestador = Envio.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj CpfCnpj = new tcCpfCnpj();
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                CpfCnpj.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                CpfCnpj.Cpf = nfse.Emi_CPF_CNPJ;
            Prestador.CpfCnpj = CpfCnpj;
            // Unlike the lot request, the municipal registration is passed as stored, without
            // numeric parsing.
            Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            tcIdentificacaoRps IdentRPS = Envio.IdentificacaoRps = new tcIdentificacaoRps();

            long rpsField = 0;
            // An RPS number that does not parse as a long is sent as "0", and leading zeros are
            // dropped, so "0042" is sent as "42".
            rpsField = long.TryParse(nfse.NumeroRPS, out rpsField) ? rpsField : 0;

            IdentRPS.Numero = rpsField.ToString();
            IdentRPS.Serie = nfse.SerieRPS;
            IdentRPS.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return Envio;
        }

        /// <summary>
        /// The status query reuses the lot query, so both send the same request and share the same
        /// reply handling.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }

        #endregion
    }
}
