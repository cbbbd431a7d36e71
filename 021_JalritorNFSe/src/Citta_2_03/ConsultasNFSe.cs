/*
 * Builds two consultation requests for this municipal NFSe service, sends them through Transmissao
 * and copies the answer onto the CAD_NFSe passed in. One request asks for the batch status by
 * protocol and the other asks for the issued NFSe by RPS. Each public consultation serializes a
 * request object to a file in the consultation folder, strips the XML declaration and namespace
 * attributes by text replacement, and saves the file back. It then transmits the document and
 * hands the response string to its own Processa method. That CAD_NFSe is the state they share:
 * status, messages, NFSe number and returned tax values are written onto it.
 */
using System;
using System.Text;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.NFSe_Services_Citta_2_03;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Citta_2_03
{
    /// <summary>
    /// Conjunto de comandos envolvendo consultas de detalhes
    /// sobre as consultas realizadas na prefeitura parametrizada
    /// </summary>
    class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// Inicializa as definições básicas das configurações da NFSe
        /// </summary>
        /// <param name="servicoNFSe">Configurações da NFSe de acordo com a prefeitura</param>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        /// <summary>
        /// Consulta os detalhes da NFSe envolvendo identificação do prestador
        /// </summary>
        /// <param name="nfse">NFSe de onde será obtido as informações iniciais para consulta de detalhe da NFSe processada</param>
        /// <param name="certificado">Certificado digital do emitente</param>
        /// <param name="path_Arquivos">Caminho básico da localização dos arquivos</param>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // popula o XML para enviar para o Serviço de consulta da NFSe conforme exigência da Prefeitura
            consultarLoteRpsEnvio consultaLoteRpsEnvio = Gera_LoteRPS(nfse);

            // Nome do arquivo XML com caminho
            string arquivoXML = String.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // With NumeroNota 15 and CodEmpresas 2 the file is consulta_lote_rps15_2.xml. A second
            // query for the same note and company overwrites it, because the stream is opened with
            // FileMode.Create.
            string arquivoXMLCompleto = path_Arquivos.NFSe_Consulta + "\\" + arquivoXML;

            // gera o XML
            System.Xml.Serialization.XmlSerializer xml = new 
                System.Xml.Serialization.XmlSerializer(typeof(consultarLoteRpsEnvio));
            System.IO.Stream flXML = new System.IO.FileStream(arquivoXMLCompleto, System.IO.FileMode.Create);
            System.IO.StreamWriter sw = new System.IO.StreamWriter(flXML, Encoding.UTF8);
            // The serializer writes straight into the FileStream, and the stream is closed next so
            // the file is complete before File.Exists and Load read it back.
            xml.Serialize(flXML, consultaLoteRpsEnvio);
            flXML.Close();

            // ler o XML gerado
            if (System.IO.File.Exists(arquivoXMLCompleto))
            {
                System.Xml.XmlDocument documentoXML = new System.Xml.XmlDocument();
                documentoXML.PreserveWhitespace = false;
                documentoXML.Load(arquivoXMLCompleto);
                // Each InnerXml assignment reparses the whole document. After these removals the
                // payload placed inside the SOAP envelope carries no declaration, nil markers or
                // namespace attributes of its own.
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("<?xml version=\"1.0\"?>", String.Empty);
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xsi:nil=\"true\"", String.Empty);
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xmlns=\"http://localhost:8080/nfse/services/nfseSOAP?wsdl\"", String.Empty);
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", String.Empty);

                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", String.Empty);
                // With the declaration gone, ChildNodes[0] is the root element, so the helper gets
                // the request's top-level elements.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(documentoXML.ChildNodes[0].ChildNodes);

                // The file is saved again so that what stays on disk matches the document being
                // sent.
                documentoXML.Save(arquivoXMLCompleto);

                Transmissao trasmissao = new Transmissao(_servicoNfse, certificado, nfse);
                // Transmissao keeps only the children of the consultarLoteRpsEnvio root, wraps
                // them in a SOAP envelope and returns the raw response XML.
                string retorno = trasmissao.ConsultarLoteRPSEnvio(documentoXML);


                // processa o retorno
                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                // apaga XML de enviado ou enviando
                System.IO.File.Delete(arquivoXMLCompleto);
            }
        }

        /// <summary>
        /// Reads the batch-status response in three independent passes: Situacao, then the error
        /// list, then the returned values. A later pass can overwrite what an earlier one wrote to
        /// SituacaoInfo or Situacao.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Remove caracteres especiais
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            // processa resposta
            System.Xml.XmlDocument documentoXML = new System.Xml.XmlDocument();
            // LoadXml throws if the cleaned response is not well-formed XML.
            documentoXML.LoadXml(xmlRetorno);

            if (documentoXML.GetElementsByTagName("Situacao").Count > 0)
            {
                // Tags are matched anywhere in the response and the first Situacao wins. A value
                // outside 1 to 5 leaves Situacao and SituacaoInfo as they were.
                string situacao = documentoXML.GetElementsByTagName("Situacao")[0].InnerText;

                //1 - Não Recebido
                //2 – Não Processado
                //3 – Processado com Erro
                //4 – Processado com Sucesso;
                //5 – Nota Cancelada;                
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
                        // A successful batch is followed by a consultation by RPS through
                        // ConsultaNFSe, using the same nfse and certificate.
                        new ConsultaNFSe().Consultar(nfse, certificado,
                            TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        // A cancelled note gets the same Situacao as case 4 and is told apart only
                        // by the SituacaoInfo text.
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado,
                            TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            if (documentoXML.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                                
                // The count is read once. Mensagem is matched to Codigo by position, so the
                // response must carry one Mensagem per Codigo in the same order.
                for (int i = 0, count = documentoXML.GetElementsByTagName("Codigo").Count; i < count; i++)
                {
                    codigo = documentoXML.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = documentoXML.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // Correcao is optional and is read from the same error element as Codigo.
                    XmlElement erro = documentoXML.GetElementsByTagName("Codigo")[i].ParentNode as XmlElement;
                    if (erro != null && erro.GetElementsByTagName("Correcao").Count > 0)
                        correcao = erro.GetElementsByTagName("Correcao")[0].InnerText;

                    // The first error is appended with no separator to whatever the Situacao pass
                    // left. For status 3 with one error E1, the result is "3 – Processado com
                    // Erro" followed directly by "Erro:E1 | Mensagem:... | Correção:...".
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // After the loop codigo holds only the last error code. For errors E4 then E92
                // this branch runs, but for E92 then E4 it does not. When it runs, the accumulated
                // error text is replaced.
                if (codigo.Equals("E92") || codigo.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 as the last code is treated like status 4: success, followed by a
                // consultation by RPS.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado,
                    TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

               // These run after the status and error handling, for every response. A value is
               // replaced only when its tag is present, and the first occurrence anywhere in the
               // response is used.
               if (documentoXML.GetElementsByTagName("Aliquota").Count > 0)
               {
                   nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("Aliquota")[0].InnerText);
               }

               if (documentoXML.GetElementsByTagName("ValorIss").Count > 0)
               {
                   nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("ValorIss")[0].InnerText);
               }

               if (documentoXML.GetElementsByTagName("BaseCalculo").Count > 0)
               {
                   nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("BaseCalculo")[0].InnerText);
               }

               if (documentoXML.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
               {
                   nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
               }
        }

        /// <summary>
        /// Builds the batch query: provider CPF/CNPJ and municipal registration, plus the protocol
        /// returned when the batch was sent.
        /// </summary>
        private consultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            consultarLoteRpsEnvio consulta = new consultarLoteRpsEnvio();
            var elementId = consulta.Prestador = new tcIdentificacaoPrestador();

            var elementCPFCNPJ = new tcCpfCnpj();
            // The length decides the field. A 14-character "12345678000199" goes to Cnpj and an
            // 11-character CPF goes to Cpf. A null Emi_CPF_CNPJ throws here.
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                elementCPFCNPJ.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                elementCPFCNPJ.Cpf = nfse.Emi_CPF_CNPJ;

            elementId.CpfCnpj = elementCPFCNPJ;

            long inscricao = 0;
            // The registration is normalized through long: "00123" becomes "123", while empty,
            // "12.345" or text becomes "0".
            inscricao = (long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricao) ? inscricao : 0);
            elementId.InscricaoMunicipal = inscricao.ToString();

            // The protocol is copied unchanged from the note, so it must already hold the value
            // returned by the batch submission.
            consulta.Protocolo = nfse.NumeroProtocolo;

            return consulta;
        }

        /// <summary>
        /// Consulta os detalhes da NFSe envolvendo identificação do prestador e dados do RPS
        /// </summary>
        /// <param name="nfse">NFSe de onde será obtido as informações iniciais para consulta de detalhe da NFSe processada</param>
        /// <param name="certificado">Certificado digital do emitente</param>
        /// <param name="path_Arquivos">Caminho básico da localização dos arquivos</param>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // popula o XML para enviar para o Serviço de faturamento da NFSe conforme exigência da Secretaria de finanças
            ConsultarNfseRpsEnvio nfseRPSEnvio = Gera_NFSePorRPS(nfse);

            // Nome do arquivo XML com caminho
            string arquivoXML = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // With NumeroNota 15 and CodEmpresas 2 the file is consulta_nfse_por_rps_15_2.xml,
            // overwritten on each query for that pair.
            string arquivoXMLCompleto = path_Arquivos.NFSe_Consulta + "\\" + arquivoXML;

            // gera o XML
            System.Xml.Serialization.XmlSerializer xml = new
                System.Xml.Serialization.XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            System.IO.Stream flXML = new System.IO.FileStream(arquivoXMLCompleto, System.IO.FileMode.Create);
            System.IO.StreamWriter sw = new System.IO.StreamWriter(flXML, Encoding.UTF8);
            xml.Serialize(flXML, nfseRPSEnvio);
            flXML.Close();

            // ler o XML gerado
            if (System.IO.File.Exists(arquivoXMLCompleto))
            {
                System.Xml.XmlDocument documentoXML = new System.Xml.XmlDocument();
                documentoXML.PreserveWhitespace = false;
                documentoXML.Load(arquivoXMLCompleto);
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("<?xml version=\"1.0\"?>", String.Empty);
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xsi:nil=\"true\"", String.Empty);
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xmlns=\"http://localhost:8080/nfse/services/nfseSOAP?wsdl\"", String.Empty);
                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", String.Empty);

                documentoXML.InnerXml = documentoXML.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", String.Empty);
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(documentoXML.ChildNodes[0].ChildNodes);

                documentoXML.Save(arquivoXMLCompleto);

                Transmissao trasmissao = new Transmissao(_servicoNfse, certificado, nfse);
                // The root element is looked up by the exact name ConsultarNfseRpsEnvio, case
                // included.
                string retorno = trasmissao.ConsultarNFSeRpsEnvio(documentoXML);

                // processa o retorno
                ProcessaRetorno_NFSePorRPS(retorno, nfse, path_Arquivos);

                // apaga XML de enviado ou enviando
                System.IO.File.Delete(arquivoXMLCompleto);
            }
        }

        /// <summary>
        /// Turns the response to a query by RPS into NFSe data on nfse. It throws when the response
        /// has no InfNfse or when the returned customer differs from the note's customer.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            // Remove caracteres especiais
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            System.Xml.XmlDocument documentoXML = new System.Xml.XmlDocument();
            documentoXML.LoadXml(xmlRetorno);

            // This pessimistic default stays in place whenever an exception leaves the method
            // before the success assignment below.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            // Presence is checked anywhere in the response. If FindNode then returns null, the
            // customer check and number copy are skipped, but the note is still marked successful
            // below.
            if (documentoXML.GetElementsByTagName("InfNfse").Count > 0)
            {
                var infNfse = XMLHelper.FindNode(documentoXML.ChildNodes, "InfNfse");
                if ((infNfse != null))
                {
                    var identificacaoTomadorNode = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if ((identificacaoTomadorNode != null))
                    {
                        var cpfCnpjNode = XMLHelper.FindNode(identificacaoTomadorNode.ChildNodes, "CpfCnpj");
                        if ((cpfCnpjNode != null))
                        {
                            string consulta_cpf_cnpjTomador = string.Empty;
                            var cpfNode = XMLHelper.FindNode(cpfCnpjNode.ChildNodes, "Cpf");
                            if ((cpfNode != null))
                                if (!String.IsNullOrEmpty(cpfNode.InnerText))
                                    consulta_cpf_cnpjTomador = cpfNode.InnerText.Trim();

                            // Cnpj is read after Cpf, so when both are filled the CNPJ is the
                            // value compared.
                            var cnpjNode = XMLHelper.FindNode(cpfCnpjNode.ChildNodes, "Cnpj");
                            if ((cnpjNode != null))
                                if (!String.IsNullOrEmpty(cnpjNode.InnerText))
                                    consulta_cpf_cnpjTomador = cnpjNode.InnerText.Trim();

                            if (!String.IsNullOrEmpty(consulta_cpf_cnpjTomador))
                            {
                                // This is an exact string comparison. The response value is
                                // trimmed but the note's is not, so "12345678000199" against
                                // "12.345.678/0001-99" throws. A mismatch means this RPS number
                                // already produced an NFSe for another customer.
                                if (!(consulta_cpf_cnpjTomador.Equals(nfse.Cli_CPF_CNPJ)))
                                {
                                    throw new NFSeCustomException(String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                                }
                            }
                        }
                    }

                    // There is no null check here, so InfNfse must contain Numero. An empty Numero
                    // keeps the NumeroNFSe the note already had.
                    string nNFSe_consulta = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(nNFSe_consulta))
                        nfse.NumeroNFSe = nNFSe_consulta;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The whole cleaned response is kept, not just the Nfse element.
                nfse.RetornoXML = xmlRetorno;

                if (documentoXML.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = documentoXML.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (documentoXML.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string msgAdicional = documentoXML.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The text is appended, with a leading space, only when the helper reports it
                    // is not already there. OutrasInformacoes and LinkNfse always receive the full
                    // text.
                    if (!AjustaRetorno.VerificaObservacoesDuplicadas(nfse.MensagemAdicional, msgAdicional))
                        nfse.MensagemAdicional += string.Format(" {0}", msgAdicional);

                    nfse.OutrasInformacoes = msgAdicional;
                    nfse.LinkNfse = msgAdicional;
                }

                // Salva a NFSe Envelopada
                string arquivoXML = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // The name uses NumeroNFSe as possibly just updated above. The file goes to the
                // distribution folder, not the consultation one.
                string arquivoXMLCompleto = path_Arquivos.NFSe_Distribuicao + "\\" + arquivoXML;
                string outerXml = string.Empty;
                if (documentoXML.GetElementsByTagName("Nfse").Count > 0)
                    outerXml = documentoXML.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(outerXml))
                {
                    // Reloading replaces the whole document, so the saved file holds only the Nfse
                    // element. The value lookups below then search only inside that element;
                    // without an Nfse element they search the full response.
                    documentoXML.LoadXml(outerXml);
                    documentoXML.Save(arquivoXMLCompleto);
                }

                if (documentoXML.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (documentoXML.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (documentoXML.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (documentoXML.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(documentoXML.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
               
            }
            else
            {
                // Reached when the response has no InfNfse. Situacao stays Processado_Com_Erro
                // with an empty SituacaoInfo.
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Unlike Gera_LoteRPS, the municipal registration is sent unparsed, and the RPS number,
        /// series and type identify the note.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio consulta = new ConsultarNfseRpsEnvio();

            var elementId = consulta.Prestador = new tcIdentificacaoPrestador();

            var elementCPFCNPJ = new tcCpfCnpj();
            if (nfse.Emi_CPF_CNPJ.Length > 11)
                elementCPFCNPJ.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                elementCPFCNPJ.Cpf = nfse.Emi_CPF_CNPJ;

            elementId.CpfCnpj = elementCPFCNPJ;
            elementId.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            var elementIdentificacaoRPS = consulta.IdentificacaoRps = new tcIdentificacaoRps();
            long numeroRPS = 0;
            // The RPS number is normalized through long: "000042" becomes "42", and a non-numeric
            // or empty value becomes "0".
            numeroRPS = (long.TryParse(nfse.NumeroRPS, out numeroRPS) ? numeroRPS : 0);
            elementIdentificacaoRPS.Numero = numeroRPS.ToString();
            elementIdentificacaoRPS.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws when TipoRPS cannot be converted or falls outside -128 to
            // 127.
            elementIdentificacaoRPS.Tipo = Convert.ToSByte(nfse.TipoRPS);
            // XmlSerializer writes Tipo only when TipoSpecified is true.
            elementIdentificacaoRPS.TipoSpecified = true;
            
            return consulta;
        }

        /// <summary>
        /// Consulta os detalhes da NFSe envolvendo identificação do prestador
        /// </summary>
        /// <param name="nfse">NFSe de onde será obtido as informações iniciais para consulta de detalhe da NFSe processada</param>
        /// <param name="certificado">Certificado digital do emitente</param>
        /// <param name="path_Arquivos">Caminho básico da localização dos arquivos</param>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The batch-status query and the batch consultation are the same request here.
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
