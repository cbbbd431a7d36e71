/*
 * Asks the service for the invoice issued from an RPS and copies what it returns onto the
 * CAD_NFSe. Consultar_NFSePorRPS builds the request with Gera_NFSePorRPS, serializes it to a work
 * file in the query folder, reloads and adjusts that file, sends it through Transmissao and passes
 * the reply to ProcessaRetorno_NFSePorRPS. That method sets the situation, invoice number,
 * verification code and amounts, and saves the Nfse element in the distribution folder. The work
 * file is deleted only after the reply is processed without an exception, so a failed query leaves
 * it on disk.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;

namespace Jalritor.NFS_e.IssOnline_4R_2_0
{
    /// <summary>
    /// Queries a batch by protocol and a service receipt by number, series and type, writing each
    /// request to a work file before sending it with the client certificate.
    /// </summary>
    /// <summary>
    /// Queries of the IssOnline 4R 2.0 service (the factory's class): the invoice of an RPS,
    /// built and read like the ABRASF 2 siblings' and sent through this provider's Transmissao,
    /// which picks the production or homologation client from the invoice.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio docXMLEnvio = Gera_NFSePorRPS(nfse);

            // The name carries the note number and company code, so note 15 of company 3 gives
            // consulta_nfse_por_rps_15_3.xml; a repeat query of the same note reuses that name.
            string nomeArquivo = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio));
            // FileMode.Create truncates any file already at this path, so a file left by an
            // earlier failed query is replaced.
            System.IO.Stream xmlStream = new System.IO.FileStream(path, System.IO.FileMode.Create);
            System.IO.StreamWriter xmlStreamWriter = new System.IO.StreamWriter(xmlStream, Encoding.UTF8);

            xmlSerializer.Serialize(xmlStream, docXMLEnvio);
            // The stream is closed before the existence check and Load so that the serialized
            // request is on disk when XmlDocument reads it.
            xmlStream.Close();

            if (System.IO.File.Exists(path))
            {

                XmlDocument xmlDoc = new XmlDocument();
                // With whitespace preserved, the layout written by the serializer survives the
                // reload and the save below.
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(path);

                // Only a declaration written exactly in this form is removed; a declaration with
                // other attributes would stay in InnerXml.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                // Index 1 assumes one node comes before the root; with whitespace preserved, that
                // node is the whitespace that followed the removed declaration.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // Saving after the adjustments keeps the work file the same as the document that
                // is sent.
                xmlDoc.Save(path);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(xmlDoc, nfse);

                //Processa Retorno
                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);

                //funcionou, então apaga o arquivo
                System.IO.File.Delete(path);
            }
        }

        /// <summary>
        /// Faz o tratamento do Retorno(XML), para processar os resultados da consulta NFSe por RPS.
        /// </summary>
        /// <param name="xmlRetorno">XML de retorno</param>
        /// <param name="nfse">Entidade com a nota fiscal</param>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            // The reply is cleaned before LoadXml so that it can be parsed; a reply that is still
            // not well-formed makes LoadXml throw.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno.ToString());

            // The invoice starts out as processed with error and with empty info, so an exception
            // thrown below leaves it in that state.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            // GetElementsByTagName searches the whole reply; with no InfNfse anywhere, the else
            // branch throws.
            if (xmlRetornoDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                // If FindNode returns null here, the taker check and the number are skipped, but
                // the invoice is still marked as successful below.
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

                            // Cnpj is read after Cpf, so when both have text the Cnpj value is the
                            // one compared.
                            XmlNode cnpj = UtilNfse.XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpjRetorno = cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpjRetorno))
                            {
                                // The comparison is exact, so the same document written with and
                                // without punctuation counts as different. A mismatch means this
                                // RPS number belongs to an invoice of another taker, and the throw
                                // leaves the situation as processed with error.
                                if (!cpfCnpjRetorno.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException("Número de RPS: " + nfse.NumeroNota + ", Série: " + nfse.SerieRPS + " já utilizado. Verifique a configuração de numeração da nota!");
                            }
                        }
                    }

                    // An empty Numero leaves NumeroNFSe unchanged.
                    string numeroNota = UtilNfse.XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;

                    if (!string.IsNullOrEmpty(numeroNota))
                        nfse.NumeroNFSe = numeroNota;
                }
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;
                // Each lookup takes the first match in document order.
                if (xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRetornoDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;
                if (xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string valorOutrasInformacoes = xmlRetornoDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;

                    // The Contains check stops repeated queries from appending the same text to
                    // MensagemAdicional more than once.
                    if (!nfse.MensagemAdicional.Contains(valorOutrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", valorOutrasInformacoes);

                    nfse.OutrasInformacoes = valorOutrasInformacoes;

                    nfse.LinkNfse = valorOutrasInformacoes;
                }

                // For NFS-e 123 of company 3 the file is NFSe_123_3.xml; if no number was read,
                // whatever NumeroNFSe already held is used.
                string arquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string pathDestino = path_Arquivos.NFSe_Distribuicao + @"\" + arquivo;

                string VAL_XML_EXTRAIDO = string.Empty;
                if (xmlRetornoDoc.GetElementsByTagName("Nfse").Count > 0)
                    VAL_XML_EXTRAIDO = xmlRetornoDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(VAL_XML_EXTRAIDO))
                {
                    // Reloading replaces the reply in the same XmlDocument, so the amount lookups
                    // below search only the Nfse element; without one, they search the whole
                    // reply.
                    xmlRetornoDoc.LoadXml(VAL_XML_EXTRAIDO);
                    xmlRetornoDoc.Save(pathDestino);
                }

                #region Ajustando Retorno.

                // Each amount is set only when its tag exists, so any other amount keeps its
                // earlier value.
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

        private Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio consultarNFSe = new Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio();
            consultarNFSe.Prestador = new Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.tcIdentificacaoPrestador();
            // A document longer than 11 characters is sent as Cnpj: 14 digits go as Cnpj and 11 as
            // Cpf, but a masked CPF such as 123.456.789-00 has 14 characters and also goes as
            // Cnpj.
            consultarNFSe.Prestador.CpfCnpj = new Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11
                      ? Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ItemChoiceType.Cnpj
                      : Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            consultarNFSe.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            consultarNFSe.IdentificacaoRps = new Serializacao.tcIdentificacaoRps();

            long numRPS = 0;            
            // A number that does not parse becomes 0, and parsing drops leading zeros, so "000123"
            // is sent as "123" and "12A" as "0".
            numRPS = long.TryParse(nfse.NumeroRPS, out numRPS) ? numRPS : 0;

            consultarNFSe.IdentificacaoRps.Numero = numRPS.ToString();
            consultarNFSe.IdentificacaoRps.Serie = nfse.SerieRPS;
            // TipoRPS must fit a signed byte (-128 to 127), or Convert throws before anything is
            // sent.
            consultarNFSe.IdentificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultarNFSe;
        }

        /// <summary>
        /// The service has no batch methods, so the batch status and the batch query both ask for
        /// the invoice of the RPS.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_NFSePorRPS(nfse, certificado, path_Arquivos);
        }

        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_NFSePorRPS(nfse, certificado, path_Arquivos);
        }
    }
}
