using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.EL_2_04.Serializacao;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;

namespace Jalritor.NFS_e.EL_2_04
{
    /// <summary>
    /// Classe referente as consultas de NFSe extensão 2.04 do padrão NFSe ABRASF
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        #region Construtor
        /// <summary>
        /// Construtor default
        /// </summary>
        /// <param name="servicoNFSe">Entidade de serviço de NFSe, contém os links dos serviços de NFSe, as URLs do webservice.</param>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }
        #endregion Construtor

        #region Métodos

        #region Consultar_LoteRPS
        /// <summary>
        /// Método de Consulta de LoteRPS.
        /// Verifica se o que a NFSE está hexiste no diretório, se sim monta o objeto de consulta de lote de RPS.
        /// Grava o XML e envia-o para o webservice. Recebendo o retorno, grava o arquivo e encaminha para o método
        /// ProcessaRetorno_SituacaoLote e processa o retorno da Prefeitura.
        /// </summary>
        /// <param name="nfse"></param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //Verifica se o que a NFSE está hexiste no diretório, se sim monta o objeto de consulta de lote de RPS.
            //Grava o XML e envia-o para o webservice.
            //Recebe o retorno do webservice e inicia o tratamento dos dados.
            ConsultarLoteRpsEnvio consultarLoteRpsEnvio = new ConsultarLoteRpsEnvio();
            // The instance created just above is discarded; only the object built here is
            // serialized.
            consultarLoteRpsEnvio = Gera_LoteRPS(nfse); //Gera objeto de Consulta de Lote

            string arquivo_Consulta = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string endereco_Consulta = (path_Arquivos.NFSe_Consulta + "\\" + arquivo_Consulta);
            XmlSerializer writer = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            // FileMode.Create truncates any earlier request file for the same note and company, so
            // a repeated query never appends to stale XML.
            Stream strm = new FileStream(endereco_Consulta, FileMode.Create);
            StreamWriter wtxt = new StreamWriter(strm, Encoding.UTF8);
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("ns1", "http://www.abrasf.org.br/nfse.xsd");
            // Serializing to the raw stream bypasses the StreamWriter, so the file encoding comes
            // from the serializer's own defaults and not from the UTF8 writer.
            writer.Serialize(strm, consultarLoteRpsEnvio, ns);
            strm.Close();

            if (File.Exists(endereco_Consulta))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(endereco_Consulta);
                // Assigning InnerXml reparses the document, so the declaration string must match
                // the serializer output exactly or nothing is removed.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace(@"<?xml version=""1.0""?>", string.Empty);
                // ChildNodes[1] assumes the declaration is still node 0 and the request root is
                // node 1; if the document's node order changes, this indexes the wrong node or
                // throws.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                // The request file is rewritten with the cleaned content before sending, so the
                // saved copy matches what is transmitted.
                xmlDoc.Save(endereco_Consulta);
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string result = transmissao.ConsultarLoteRPSEnvio(xmlDoc);

                // The request file is deleted only after the reply has been processed; if
                // transmission or processing throws, the file stays on disk.
                ProcessaRetorno_SituacaoLote(result, nfse, certificado, path_Arquivos);
                File.Delete(endereco_Consulta);
            }
        }

        /// <summary>
        /// Branch order matters: an InfNfse element is treated as a full invoice reply before
        /// Situacao or Codigo are looked at, because a reply carrying the invoice is handed over
        /// entirely to ProcessaRetorno_NFSePorRPS.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
                return;
            }
            else if (xmlDoc.GetElementsByTagName("Situacao").Count > 0 &&
                 Evvavex.Util.ConversorHelper.Int(xmlDoc.GetElementsByTagName("Situacao")[0].InnerText) > 0)
            {
                string situacaoNFSe = xmlDoc.GetElementsByTagName("Situacao")[0].InnerText;

                // Values outside 1 to 5 match no case and leave nfse status and text unchanged.
                switch (situacaoNFSe)
                {
                    case "1":   //Não Recebido
                        nfse.SituacaoInfo = "1 - Não Recebido";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;//NFse nao recebida, realiza a reenvio.
                        break;

                    case "2":   //Não Processado
                        nfse.SituacaoInfo = "2 – Não Processado";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;//Lote nao processado, realiza a reconsulta
                        break;

                    case "3":   //Processado com Erros
                        nfse.SituacaoInfo = "3 – Processado com Erro";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;

                    case "4":
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        //Chama metodo de consulta na nota para realizar a leitura da nota
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;

                    // A cancelled note (5) is stored as Processado_Com_Sucesso, so only
                    // SituacaoInfo tells it apart from 4.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        //Chama metodo de consulta na nota para realizar a leitura da nota
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;


                }
            }
            else if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                // i caches the Codigo count once; Mensagem and Correcao are indexed by the same j,
                // so each error must carry a Mensagem in the same order or indexing throws.
                for (int i = xmlDoc.GetElementsByTagName("Codigo").Count, j = 0; j < i; j++)
                {
                    codigo = xmlDoc.GetElementsByTagName("Codigo")[j].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[j].InnerText;
                    correcao = string.Empty;

                    // A Correcao is read only when one exists at index j.
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > j)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[j].InnerText;

                    if (j > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}"
                        , codigo
                        , mensagem
                        , correcao);
                }

                // Only the last code read decides the status; earlier codes only add text to
                // SituacaoInfo.
                if (codigo.Equals("E92") || codigo.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    // This overwrites the accumulated error text instead of appending to it.
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 and E010 are treated as a successful batch and trigger the invoice query,
                // just as Situacao 4 does.
                if (codigo.Equals("E10") || codigo.Equals("E010"))//Para a prefeitura(Erro E010, ja nao existe na resolucao 16 de 2012.
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Chama metodo de consulta na nota para realizar a leitura da nota
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }
        

        /// <summary>
        /// Método referente a gerar o objeto de consulta de lote
        /// </summary>
        /// <param name="nfse">Entidade de nota fiscal do serviço eletrônico</param>
        /// <returns></returns>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio loteRPS = new ConsultarLoteRpsEnvio();
            tcIdentificacaoPessoaEmpresa prestador = loteRPS.Prestador = new tcIdentificacaoPessoaEmpresa();

            // More than 11 characters is read as a CNPJ, otherwise a CPF; e.g. 14 digits gives
            // Cnpj, 11 gives Cpf.
            tcCpfCnpj cpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            prestador.CpfCnpj = cpfCnpj;
            long inscricaoMunicipal = 0;
            // A non-numeric municipal registration becomes 0; leading zeros are dropped, e.g.
            // "00123" is sent as "123".
            inscricaoMunicipal = Int64.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;

            prestador.InscricaoMunicipal = inscricaoMunicipal.ToString();

            // The batch query is keyed by the protocol number stored from the earlier submission.
            loteRPS.Protocolo = nfse.NumeroProtocolo;

            return loteRPS;
        }

        #endregion Consultar_LoteRPS

        #region Consultar_NFSePorRPS
        /// <summary>
        /// Método de Consulta de NFSe pelo Rps.
        /// Verifica se o que a NFSE está hexiste no diretório, se sim monta o objeto de consulta de lote de RPS.
        /// Grava o XML e envia-o para o webservice. Recebendo o retorno, grava o arquivo e encaminha para o método
        /// ProcessaRetorno_NFSePorRPS e processa o retorno da Prefeitura.
        /// </summary>
        /// <param name="nfse"></param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //Verifica se o que a NFSE está hexiste no diretório, se sim monta o objeto de consulta de lote de RPS.
            //Grava o XML e envia-o para o webservice.
            //Recebe o retorno do webservice e inicia o tratamento dos dados.
            ConsultarNfseRpsEnvio consultarNfseRps = new ConsultarNfseRpsEnvio();
            consultarNfseRps = Gera_NFSePorRPS(nfse); //Gera objeto de consulta de lote

            string arquivo_Consulta = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string endereco_Consulta = (path_Arquivos.NFSe_Consulta + "\\" + arquivo_Consulta);
            XmlSerializer writer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream strm = new FileStream(endereco_Consulta, FileMode.Create);
            StreamWriter wtxt = new StreamWriter(strm, Encoding.UTF8);
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("ns1", "http://www.abrasf.org.br/nfse.xsd");
            writer.Serialize(strm, consultarNfseRps, ns);
            strm.Close();

            if (File.Exists(endereco_Consulta))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(endereco_Consulta);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace(@"<?xml version=""1.0""?>", string.Empty);
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                xmlDoc.Save(endereco_Consulta);
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string result = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);

                ProcessaRetorno_NFSePorRPS(result, nfse, path_Arquivos);
                File.Delete(endereco_Consulta);
            }
        }

        /// <summary>
        /// Status starts as Processado_Com_Erro with empty text, so a reply with only error codes
        /// ends in error unless a code below overrides it.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                //Verifica se a numeracao da NFSe já não foi utilizada
                var infNFSe = XMLHelper.FindNode(xmlDoc.ChildNodes, "InfNfse");
                // If InfNfse exists but FindNode misses it, number and buyer checks are skipped
                // yet the note is still marked successful below.
                if (infNFSe != null)
                {
                    var identificacaoTomador = XMLHelper.FindNode(infNFSe.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        var cpfCnpjTomador = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");

                        if (cpfCnpjTomador != null)
                        {
                            var cpfTomNFSe = string.Empty;

                            var nodeCPF = XMLHelper.FindNode(cpfCnpjTomador.ChildNodes, "Cpf");
                            if (nodeCPF != null)
                            {
                                if (!string.IsNullOrEmpty(nodeCPF.InnerText))
                                    cpfTomNFSe = nodeCPF.InnerText;
                            }

                            var nodeCNPJ = XMLHelper.FindNode(cpfCnpjTomador.ChildNodes, "Cnpj");
                            if (nodeCNPJ != null)
                            {
                                // When both Cpf and Cnpj are filled, the Cnpj value wins because
                                // it is read last.
                                if (!string.IsNullOrEmpty(nodeCNPJ.InnerText))
                                    cpfTomNFSe = nodeCNPJ.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfTomNFSe))
                            {
                                // A buyer document that differs from this note's client means the
                                // RPS number already belongs to another invoice, so processing
                                // stops before any field is updated.
                                if (!cpfTomNFSe.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(
                                        string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // FindNode returning null for Numero throws a NullReferenceException here.
                    var numeroNFSe = XMLHelper.FindNode(infNFSe.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNFSe))
                        nfse.NumeroNFSe = numeroNFSe;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (xmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string LinkNFSe = xmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The link is appended only if absent, so repeated queries do not duplicate it
                    // in MensagemAdicional.
                    if (!nfse.MensagemAdicional.Contains(LinkNFSe))
                        nfse.MensagemAdicional += string.Format(" {0}", LinkNFSe);

                    nfse.OutrasInformacoes = LinkNFSe;
                    nfse.LinkNfse = LinkNFSe;
                }

                #region Grava dados da NFSe em xml
                // The file name uses NumeroNFSe, so it must be set before this point; otherwise
                // the name holds whatever number the note had before.
                string xmlNFSe = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string xmlNotaFiscal = (path_Arquivos.NFSe_Distribuicao + "\\" + xmlNFSe);
                string xmlNotaFiscalRetorno = string.Empty;

                if (xmlDoc.GetElementsByTagName("Nfse").Count > 0)
                    xmlNotaFiscalRetorno = xmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNotaFiscalRetorno))
                {
                    // xmlDoc is replaced by the Nfse fragment, so the tax lookups below search
                    // only that fragment when one was found.
                    xmlDoc.LoadXml(xmlNotaFiscalRetorno);
                    xmlDoc.Save(xmlNotaFiscal);
                }
                #endregion Grava dados da NFSe em xml

                if (xmlDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Each tax value takes only the first matching element in the document.
                    nfse.Ret_Aliquota = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
            else if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                for (int i = xmlDoc.GetElementsByTagName("Codigo").Count, j = 0; j < i; j++)
                {
                    codigo = xmlDoc.GetElementsByTagName("Codigo")[j].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[j].InnerText;
                    correcao = string.Empty;

                    if (xmlDoc.GetElementsByTagName("Correcao").Count > j)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[j].InnerText;

                    if (j > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}"
                        , codigo
                        , mensagem
                        , correcao);
                }

                // As in the batch handler, the last code alone decides the status.
                if (codigo.Equals("E92") || codigo.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                if (codigo.Equals("E10") || codigo.Equals("E010"))//Para a prefeitura(Erro E010, ja nao existe na resolucao 16 de 2012.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
            }
            else
                throw new NFSeCustomException(
                    string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!"
                    , nfse.NumeroNota
                    , nfse.SerieRPS));
        }

        /// <summary>
        /// Método referente a gerar o objeto de consulta de lote
        /// </summary>
        /// <param name="nfse">Entidade de nota fiscal do serviço eletrônico</param>
        /// <returns></returns>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio consultarNfseRps = new ConsultarNfseRpsEnvio();
            tcIdentificacaoPessoaEmpresa prestador = consultarNfseRps.Prestador = new tcIdentificacaoPessoaEmpresa();

            tcCpfCnpj cpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            prestador.CpfCnpj = cpfCnpj;
            // Unlike the batch query, the municipal registration is sent as stored, without
            // numeric normalization.
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            tcIdentificacaoRps identificacaoRps = consultarNfseRps.IdentificacaoRps = new tcIdentificacaoRps();

            long numeroRPS = 0;
            // A non-numeric RPS number becomes "0" in the request.
            numeroRPS = Int64.TryParse(nfse.NumeroRPS, out numeroRPS) ? numeroRPS : 0;

            identificacaoRps.Numero = numeroRPS.ToString();
            identificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws when TipoRPS is outside -128 to 127 or cannot be converted.
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultarNfseRps;
        }

        #endregion Consultar_NFSePorRPS

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Batch status and batch query share one flow; the Situacao branch covers the status
            // reply.
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
        #endregion Métodos
    }
}
