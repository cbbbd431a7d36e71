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

        /// <summary>
        /// The request file is deleted only after the reply has been processed, so an exception
        /// from validation, transmission or parsing leaves the request XML on disk.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio docXMLEnvio = Gera_NFSePorRPS(nfse);

            string nomeArquivo = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            string path = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo;

            System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio));
            System.IO.Stream xmlStream = new System.IO.FileStream(path, System.IO.FileMode.Create);
            System.IO.StreamWriter xmlStreamWriter = new System.IO.StreamWriter(xmlStream, Encoding.UTF8);

            xmlSerializer.Serialize(xmlStream, docXMLEnvio);
            xmlStream.Close();

            if (System.IO.File.Exists(path))
            {

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.Load(path);

                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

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
        /// Starts from error with empty info, so every path that does not reach success leaves the
        /// record marked as an error.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = Jalritor.NFS_e.UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlDoc.GetElementsByTagName("ii:InfNfse").Count > 0)
            {
                XmlNode inf_nfse = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(xmlDoc.ChildNodes, "ii:InfNfse");
                if (inf_nfse != null)
                {
                    // Guards against the case where a receipt with a zero customer document
                    // returns another customer's invoice with the same number. A customer document
                    // that does not match the one stored on the record aborts with a
                    // duplicate-numbering error.
                    XmlNode identTomador = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(inf_nfse.ChildNodes, "ii:IdentificacaoTomador");

                    //Existe um caso onde caso o RPS esteja com o CNPJ do cliente como 0 (zero) o webservice pega a nota de outro cliente utilizansdo como critério o número da nota,
                    //Porém no retorno no identificador do tomador tem o CNPJ do Tomador, então foi criado essa validação
                    if (identTomador != null)
                    {
                        XmlNode id_cpf_cnpj = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(identTomador.ChildNodes, "ii:CpfCnpj");

                        if (id_cpf_cnpj != null)
                        {                            
                            string cpfCNPJ_Tomador = string.Empty;

                            XmlNode id_cpf = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(id_cpf_cnpj.ChildNodes, "ii:Cpf");
                            if (id_cpf != null)
                            {
                                if (!string.IsNullOrEmpty(id_cpf.InnerText))
                                    cpfCNPJ_Tomador = id_cpf.InnerText;
                            }

                            XmlNode id_cnpj = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(id_cpf_cnpj.ChildNodes, "ii:Cnpj");
                            if (id_cnpj != null)
                            {
                                // When both Cpf and Cnpj are present, Cnpj wins because it is read
                                // last.
                                if (!string.IsNullOrEmpty(id_cnpj.InnerText))
                                    cpfCNPJ_Tomador = id_cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCNPJ_Tomador))
                            {
                                if (!cpfCNPJ_Tomador.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }


                    // Assumes every InfNfse holds a Numero, and FindNode returning null here
                    // throws. An empty number keeps the previous NumeroNFSe.
                    string numero = Jalritor.NFS_e.UtilNfse.XMLHelper.FindNode(inf_nfse.ChildNodes, "ii:Numero").InnerText;
                    if (!string.IsNullOrEmpty(numero))
                        nfse.NumeroNFSe = numero;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (xmlDoc.GetElementsByTagName("ii:CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("ii:CodigoVerificacao")[0].InnerText;

                if (xmlDoc.GetElementsByTagName("ii:OutrasInformacoes").Count > 0)
                {
                    string outrasInfo = xmlDoc.GetElementsByTagName("ii:OutrasInformacoes")[0].InnerText;

                    // Contains throws if MensagemAdicional is null. The text is appended only
                    // once, so repeated queries do not duplicate it.
                    if (!nfse.MensagemAdicional.Contains(outrasInfo))   
                        nfse.MensagemAdicional += String.Format(" {0}", outrasInfo);

                    nfse.OutrasInformacoes = outrasInfo;
                    nfse.LinkNfse = outrasInfo;
                }

                // Named from the issued number. If no number was returned, the name uses whatever
                // NumeroNFSe already held.
                string nomeArquivo = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);

                string path = path_Arquivos.NFSe_Distribuicao + @"\" + nomeArquivo;

                string xmlNFSe = string.Empty;
                if (xmlDoc.GetElementsByTagName("ii:Nfse").Count > 0)
                    xmlNFSe = xmlDoc.GetElementsByTagName("ii:Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNFSe))
                {
                    // From this point xmlDoc holds only the Nfse element, so the tax values below
                    // are read from it. If there is no Nfse element, they are read from the full
                    // reply instead.
                    xmlDoc.LoadXml(xmlNFSe);
                    xmlDoc.Save(path);
                }

                //Dados finais da Nota
                if (xmlDoc.GetElementsByTagName("ii:Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:Aliquota")[0].InnerText);
                }
                if (xmlDoc.GetElementsByTagName("ii:ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:ValorIss")[0].InnerText);
                }
                if (xmlDoc.GetElementsByTagName("ii:BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:BaseCalculo")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ii:ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = Jalritor.NFS_e.UtilNfse.ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ii:ValorLiquidoNfse")[0].InnerText);
                }

            }
            else if (xmlDoc.GetElementsByTagName("ii:Codigo").Count > 0)
            {
                #region Tratamento "Código - Mensagem - Correção"

                string cod = string.Empty;
                string msg = string.Empty;
                string corr = string.Empty;

                for (int i = xmlDoc.GetElementsByTagName("ii:Codigo").Count, ix = 0; ix < i; ix++)
                {
                    cod = xmlDoc.GetElementsByTagName("ii:Codigo")[ix].InnerText;
                    msg = xmlDoc.GetElementsByTagName("ii:Mensagem")[ix].InnerText;

                    corr = string.Empty;

                    if (xmlDoc.GetElementsByTagName("ii:Correcao").Count > 0)
                        corr = xmlDoc.GetElementsByTagName("ii:Correcao")[ix].InnerText;

                    if (ix > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, msg, corr);
                }

                // As in the batch reply, only the last code decides. Here E92 or E178 sets the
                // record to waiting.
                if (cod.Equals("E92") || cod.Equals("E178"))
                {
                    //Gerou RPS
                    //Situacao 1 - Gerado com Sucesso hora de CONVERTER
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                if (cod.Equals("E10") || cod.Equals("E010"))
                {
                    // Only the message changes for these codes, so the status stays as an error,
                    // unlike the batch path.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }

                #endregion
            }
            else
            {
                // A reply with neither an invoice nor error codes cannot be matched to the
                // receipt, so it is raised instead of being stored.
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }

        }

        private Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio consultarNFSe = new Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ConsultarNfseRpsEnvio();
            consultarNFSe.Prestador = new Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.tcIdentificacaoPrestador();
            consultarNFSe.Prestador.CpfCnpj = new Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.tcCpfCnpj()
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11
                      ? Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ItemChoiceType.Cnpj
                      : Jalritor.NFS_e.IssOnline_4R_2_0.Serializacao.ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };

            // Sent as stored, unlike the batch query, which reduces it to a number.
            consultarNFSe.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            consultarNFSe.IdentificacaoRps = new Serializacao.tcIdentificacaoRps();

            long numRPS = 0;            
            // A non-numeric receipt number becomes "0".
            numRPS = long.TryParse(nfse.NumeroRPS, out numRPS) ? numRPS : 0;

            consultarNFSe.IdentificacaoRps.Numero = numRPS.ToString();
            consultarNFSe.IdentificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws if TipoRPS is not within -128 to 127.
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
