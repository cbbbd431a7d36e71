/*
 * Queries the municipal NFS-e web service for the note issued from an RPS and copies the result
 * onto the CAD_NFSe record. Consultar_NFSePorRPS runs the steps in order: Gera_NFSePorRPS builds
 * the request object, which is serialized to a work file, cleaned, sent through Transmissao, and
 * then read by ProcessaRetorno_NFSePorRPS. That method decides success or failure, fills the
 * record's number, verification code and tax values, and saves the returned note under the
 * distribution folder. Failures come back to the caller as NFSeCustomException.
 */
using System;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0;
using Jalritor.NFS_e.NotaGoiania_2_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.NotaGoiania_2_0
{
    internal class ConsultasNFSe: Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {}

        /// <summary>
        /// Writes the request to disk, reloads and cleans it, sends it, and deletes the work file
        /// only after the reply has been processed, so it stays on disk if sending or processing
        /// throws.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio consultarNfseRpsEnvio = Gera_NFSePorRPS(nfse);

            // The file name combines the note number and company code, so two queries for the same
            // pair use the same file.
            string arqNFSeEnvio = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota.ToString(), nfse.CodEmpresas.ToString());

            string arqNFSeEnvioCompleto = path_Arquivos.NFSe_Consulta + @"\" + arqNFSeEnvio;

            XmlSerializer ser = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream stream = new FileStream(arqNFSeEnvioCompleto, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);

            ser.Serialize(stream, consultarNfseRpsEnvio);
            stream.Close();

            // Sending is skipped without any error when the serialized file is not found.
            if (File.Exists(arqNFSeEnvioCompleto))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(arqNFSeEnvioCompleto);
                // XmlSerializer writes an XML declaration first, so index 1 is the root element.
                // The character substitution runs over that root's children before the document is
                // saved and sent.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                xmlDoc.Save(arqNFSeEnvioCompleto);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string retornoXML = transmissao.ConsultarNFSeRpsEnvio(xmlDoc, nfse);

                ProcessaRetorno_NFSePorRPS(retornoXML, nfse, path_Arquivos);

                File.Delete(arqNFSeEnvioCompleto);
            }

        }
        /// <summary>
        /// Parses the service reply into the record. The status is set to error first and is only
        /// changed to success when an InfNfse element is present; otherwise the method throws.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlRetX = new XmlDocument();
            xmlRetX.LoadXml(xmlRetorno);

            // Default result, which holds if anything below throws before success is set.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlRetX.GetElementsByTagName("InfNfse").Count > 0)
            {
                XmlNode nodeInfNfse = XMLHelper.FindNode(xmlRetX.ChildNodes, "InfNfse");
                if (nodeInfNfse != null)
                {
                    XmlNode node = XMLHelper.FindNode(nodeInfNfse.ChildNodes, "IdentificacaoTomador");
                    if(node!=null)
                    {
                        XmlNode nodeCpfCnpj = XMLHelper.FindNode(node.ChildNodes, "CpfCnpj");
                        if(nodeCpfCnpj!=null)
                        {
                            // When both Cpf and Cnpj are present and non-empty, Cnpj is read
                            // second and wins.
                            string cpfcnpj = string.Empty;
                            XmlNode nodeCpf = XMLHelper.FindNode(nodeCpfCnpj.ChildNodes, "Cpf");
                            if(nodeCpf!=null)
                            {
                                if (!string.IsNullOrEmpty(nodeCpf.InnerText))
                                    cpfcnpj = nodeCpf.InnerText;
                            }
                            XmlNode nodeCnpj = XMLHelper.FindNode(nodeCpfCnpj.ChildNodes, "Cnpj");
                            if (nodeCnpj != null)
                            {
                                if (!string.IsNullOrEmpty(nodeCnpj.InnerText))
                                    cpfcnpj = nodeCnpj.InnerText;
                            }
                            if (!string.IsNullOrEmpty(cpfcnpj))
                            {
                                // A returned client document that differs from the record's client
                                // means the RPS number already belongs to another client's note,
                                // so the query is rejected.
                                if (!cpfcnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }
                    string numeroNota = XMLHelper.FindNode(nodeInfNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNota))
                        nfse.NumeroNFSe = numeroNota;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (xmlRetX.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRetX.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlRetX.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string outrasInformacoes = xmlRetX.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The containment check keeps repeated queries from appending the same text to
                    // MensagemAdicional more than once.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);

                    nfse.OutrasInformacoes = outrasInformacoes;
                    // The same OutrasInformacoes text is stored as both the extra information and
                    // the link.
                    nfse.LinkNfse = outrasInformacoes;
                }

                //GRava o arquivo após o retorno
                string arqNFSeRetorno = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas.ToString());
                // The saved file is named after the NFS-e number just read, or the record's
                // earlier value if Numero was empty.
                string arqNFSeRetornoCompleto = path_Arquivos.NFSe_Distribuicao + @"\" + arqNFSeRetorno;
                string nfseBody = string.Empty;

                if (xmlRetX.GetElementsByTagName("Nfse").Count > 0)
                    nfseBody = xmlRetX.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(nfseBody))
                {
                    // From here on xmlRetX holds only the Nfse fragment, so the value lookups
                    // below search inside it. When no Nfse element was returned, they search the
                    // whole reply.
                    xmlRetX.LoadXml(nfseBody);
                    xmlRetX.Save(arqNFSeRetornoCompleto);
                }

                #region Recupera valores do retorno
                if (xmlRetX.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlRetX.GetElementsByTagName("Aliquota")[0].InnerText);
                }
                if (xmlRetX.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlRetX.GetElementsByTagName("ValorIss")[0].InnerText);
                }
                if (xmlRetX.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlRetX.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }
                if (xmlRetX.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlRetX.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
                #endregion
            }
            else
            {
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS ));
            }

            
        }
        /// <summary>
        /// Builds the query from the issuer's identification and the RPS number, series and type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio consulta = new ConsultarNfseRpsEnvio();

            tcIdentificacaoPrestador idPrest = consulta.Prestador = new tcIdentificacaoPrestador();
            // More than 11 characters selects Cnpj, otherwise Cpf. For example, "12345678000199"
            // (14) is sent as Cnpj and "12345678901" (11) as Cpf.
            tcCpfCnpj cpfcnpj = new tcCpfCnpj { ItemElementName = (nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf), Item = nfse.Emi_CPF_CNPJ };
            idPrest.CpfCnpj = cpfcnpj;
            idPrest.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            tcIdentificacaoRps ideRps = consulta.IdentificacaoRps = new tcIdentificacaoRps();
            Int64 ideRpsX = 0;
            // A non-numeric RPS number becomes 0, and parsing drops leading zeros, so "00042" is
            // sent as "42".
            ideRpsX = Int64.TryParse(nfse.NumeroRPS, out ideRpsX) ? ideRpsX : 0;
            ideRps.Numero = ideRpsX.ToString();
            ideRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws if TipoRPS falls outside -128..127 or cannot be converted.
            ideRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consulta;
        }
    }
    
    
}
