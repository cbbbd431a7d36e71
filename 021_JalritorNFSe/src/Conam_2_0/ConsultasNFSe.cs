/*
 * Queries the Conam 2.0 service for the state of a submitted RPS batch and for the notes it
 * produced. Both queries follow one path. A Gera_ method builds a request from the protocol number
 * and login tokens on CAD_NFSe. The request is serialized to a file in the query folder, cleaned
 * and sent through Transmissao. A ProcessaRetorno_ method then writes status, messages, note
 * number and verification code back onto the same CAD_NFSe. When the batch status says processed,
 * the status query goes on to fetch the note through ConsultaNFSe, and the lookup by RPS reuses
 * the batch-notes query.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Evvavex.Serialization;
using System.Xml.Serialization;
using Jalritor.NFS_e.Conam_2_0.Serializacao;
using System.IO;
using Jalritor.NFS_e.Entidade;
using Evvavex.Util;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Conam_2_0
{
    internal class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        /// <summary>
        /// Requires nfse.NumeroProtocolo from the earlier submission. The outcome is written onto
        /// nfse, and for a processed batch another query runs before this returns.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Sdt_consultaprotocoloin consultaSituacaoLote = Gera_SituacaoLote(nfse);

            string nomeArquivo_Envio = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // Because the name uses note number and company code, repeated status queries for the
            // same note overwrite one file.
            string arquivo_envio = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo_Envio;
            XmlSerializer serial = new XmlSerializer(typeof(Sdt_consultaprotocoloin));
            System.IO.Stream writer = new FileStream(arquivo_envio, FileMode.Create);
            StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);
            serial.Serialize(writer, consultaSituacaoLote);
            writer.Close();

            if (System.IO.File.Exists(arquivo_envio))
            {
                XmlDocument xmlNfse = new XmlDocument();
                xmlNfse.PreserveWhitespace = false;
                xmlNfse.Load(arquivo_envio);
                // Reparses the document without the xsd and xsi namespace declarations that
                // XmlSerializer adds to the root.
                xmlNfse.InnerXml = xmlNfse.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlNfse.InnerXml = xmlNfse.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // Child 1 of the reloaded document is the root element, child 0 being the XML
                // declaration from the serializer.
                TextoHelper.SubstituiCaracteresHTML(xmlNfse.ChildNodes[1].ChildNodes);
                xmlNfse.Save(arquivo_envio);

                // Envio de requisição para webservice de Consulta Situação NFSe
                Transmissao wsTranceRemessa = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = wsTranceRemessa.ConsultarSituacaoLoteRpsEnvio(xmlNfse);

                // Processa dados de retorno
                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);
                // Skipped when an exception escapes the request or the processing, so the file
                // stays.
                System.IO.File.Delete(arquivo_envio);
            }
        }

        /// <summary>
        /// A true Retorno, in any letter case, means the service answered the query, and the batch
        /// status is then read from the first PrtXSts element. A false Retorno with Message
        /// elements marks Inconformidade and lists the errors.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);
            if (doc.GetElementsByTagName("Retorno")[0].InnerXml.ToUpper().Equals("TRUE"))
            {
                var situacao = doc.GetElementsByTagName("PrtXSts")[0].InnerText;
                // Codes 1 and 2 keep the note waiting, 3 and 4 mark it processed with error, and 5
                // marks success. Any other code leaves Situacao and SituacaoInfo unchanged.
                switch (situacao)
                {
                    case "1":
                        nfse.SituacaoInfo = "1 – Aguardando processamento";
                        nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                        break;
                    case "2":
                        nfse.SituacaoInfo = "2 - Em Processamento";
                        nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                        break;
                    case "3":
                        nfse.SituacaoInfo = "3 – Rejeitado";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;
                    case "4":
                        nfse.SituacaoInfo = "4 – Rejeitado Parcialmente;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;
                    case "5":
                        nfse.SituacaoInfo = "5 – Processado;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        // Fetches the note right away with the same nfse object and certificate,
                        // using the consult-by-RPS service type. The path_Arquivos received here
                        // is not passed on.
                        ConsultaNFSe consultaNF = new ConsultaNFSe();
                        consultaNF.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    default:
                        break;
                }
            }
            else
            {
                if (doc.GetElementsByTagName("Message").Count > 0)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    string Id = string.Empty;
                    string Description = string.Empty;
                    // Each Message is paired by index with the i-th Id and Description. The lines
                    // are appended to the existing SituacaoInfo without clearing it first.
                    for (int i = 0, qtd = doc.GetElementsByTagName("Message").Count; i < qtd; i++)
                    {
                        Id = doc.GetElementsByTagName("Id")[i].InnerText;
                        Description = doc.GetElementsByTagName("Description")[i].InnerText;

                        if (i != 0)
                            nfse.SituacaoInfo += Environment.NewLine;

                        nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1}", Id, Description);
                        // A message saying the batch is still awaiting processing wins: the text
                        // collected so far is replaced, the note goes back to Aguardando and later
                        // messages are ignored. With messages [X, awaiting], SituacaoInfo ends as
                        // the single waiting line.
                        if (Description.Contains("Aguardando Processamento"))
                        {
                            nfse.SituacaoInfo = "1 – Aguardando processamento";
                            nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Builds the status request from the two login tokens and the protocol number, and
        /// validates none of them.
        /// </summary>
        private Sdt_consultaprotocoloin Gera_SituacaoLote(CAD_NFSe nfse)
        {
            Sdt_consultaprotocoloin consultaLote = new Sdt_consultaprotocoloin();

            consultaLote.Login = new Sdt_consultaprotocoloinLogin();
            consultaLote.Login.CodigoUsuario = nfse.TokenNFSeUsuario;
            consultaLote.Login.CodigoContribuinte = nfse.TokenNFSeEmpresa;
            consultaLote.Protocolo = nfse.NumeroProtocolo;

            return consultaLote;
        }

        /// <summary>
        /// Fetches the notes created by the batch with the given protocol. Consultar_NFSePorRPS
        /// also comes through here.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Sdt_consultanotasprotocoloin consultaLoteRPS = Gera_LoteRPS(nfse);
            //Cria diretório de envio de Consulta NF e armazena arquivo XML
            string nomeArquivo_Envio = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivo_envio = path_Arquivos.NFSe_Consulta + @"\" + nomeArquivo_Envio;
            XmlSerializer serial = new XmlSerializer(typeof(Sdt_consultanotasprotocoloin));
            System.IO.Stream writer = new FileStream(arquivo_envio, FileMode.Create);
            StreamWriter sw = new StreamWriter(writer, System.Text.Encoding.UTF8);
            serial.Serialize(writer, consultaLoteRPS);
            writer.Close();

            if (System.IO.File.Exists(arquivo_envio))
            {
                XmlDocument xmlNfse = new XmlDocument();
                xmlNfse.PreserveWhitespace = false;
                xmlNfse.Load(arquivo_envio);
                xmlNfse.InnerXml = xmlNfse.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlNfse.InnerXml = xmlNfse.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                TextoHelper.SubstituiCaracteresHTML(xmlNfse.ChildNodes[1].ChildNodes);
                xmlNfse.Save(arquivo_envio);

                // Envio de requisição para webservice de Consulta Lote RPS
                Transmissao wsTranceRemessa = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = wsTranceRemessa.ConsultarLoteRPSEnvio(xmlNfse);

                // Processa dados de retorno
                ProcessaRetorno_LoteRPS(xmlRetorno, nfse, path_Arquivos);
                System.IO.File.Delete(arquivo_envio);
            }
        }

        /// <summary>
        /// On success the response must carry an XML_Notas element, or this throws. The taker's
        /// CPF/CNPJ in the answer, reduced to digits, has to equal nfse.Cli_CPF_CNPJ. A different
        /// taker means the RPS number belongs to another note, and that throws too. An absent or
        /// empty CpfCnpjTom skips this check.
        /// </summary>
        private void ProcessaRetorno_LoteRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {          
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);
            if (doc.GetElementsByTagName("Retorno")[0].InnerXml.ToUpper().Equals("TRUE"))
            {
                if (doc.GetElementsByTagName("XML_Notas").Count == 0)
                {
                    throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
                }

                string CpfCnpjTom = string.Empty;
                if (doc.GetElementsByTagName("CpfCnpjTom").Count > 0)
                    CpfCnpjTom = TextoHelper.SomenteNumeros(doc.GetElementsByTagName("CpfCnpjTom")[0].InnerText.Trim());

                if (!string.IsNullOrEmpty(CpfCnpjTom))
                {
                    // Compared as exact strings, so Cli_CPF_CNPJ must also hold digits only to
                    // match, for example 12345678000190 rather than a punctuated form.
                    if (!CpfCnpjTom.Equals(nfse.Cli_CPF_CNPJ))
                        throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                }

                //Grava dados de retorno
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // Keeps the whole cleaned response, not just the note.
                nfse.RetornoXML = xmlRetorno;

                //Grava XML de NFSe_XXXXXXX_YYYYYYY.xml na pasta
                if (doc.GetElementsByTagName("NumNf").Count > 0)
                    nfse.NumeroNFSe = doc.GetElementsByTagName("NumNf")[0].InnerText.Trim();
                if (doc.GetElementsByTagName("CodVernf").Count > 0)
                    nfse.Codigo_Verificacao = doc.GetElementsByTagName("CodVernf")[0].InnerText.Trim();

                // With NumeroNFSe 123 and company 5, the note is saved as NFSe_123_5.xml in the
                // distribution folder, replacing any file of that name.
                string nomeXMLNfse = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string arquivo_do_envio = path_Arquivos.NFSe_Distribuicao + @"\" + nomeXMLNfse;
                string xmlNotas = string.Empty;
                if (doc.GetElementsByTagName("XML_Notas").Count > 0)
                    xmlNotas = doc.GetElementsByTagName("XML_Notas").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNotas))
                {
                    // Reusing doc here discards the parsed response, and only the XML_Notas
                    // element with its own tag is written out.
                    doc.LoadXml(xmlNotas);
                    doc.Save(arquivo_do_envio);
                }
            }
            else
            {
                if (doc.GetElementsByTagName("Message").Count > 0)
                {
                    // Unlike the status query, earlier text is cleared before the error lines are
                    // collected.
                    nfse.SituacaoInfo = "";
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    string Id = string.Empty;
                    string Description = string.Empty;
                    for (int i = 0, qtd = doc.GetElementsByTagName("Message").Count; i < qtd; i++)
                    {
                        Id = doc.GetElementsByTagName("Id")[i].InnerText;
                        Description = doc.GetElementsByTagName("Description")[i].InnerText;

                        if (i != 0)
                            nfse.SituacaoInfo += Environment.NewLine;

                        nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1}", Id, Description);
                    }
                }
            }
        }

        /// <summary>
        /// Same shape as Gera_SituacaoLote, but builds the request type for the notes query.
        /// </summary>
        private Sdt_consultanotasprotocoloin Gera_LoteRPS(CAD_NFSe nfse)
        {
            Sdt_consultanotasprotocoloin consultaLote = new Sdt_consultanotasprotocoloin();
            
            consultaLote.Login = new Sdt_consultanotasprotocoloinLogin();
            consultaLote.Login.CodigoUsuario = nfse.TokenNFSeUsuario;
            consultaLote.Login.CodigoContribuinte = nfse.TokenNFSeEmpresa;
            consultaLote.Protocolo = nfse.NumeroProtocolo;

            return consultaLote;
        }

        /// <summary>
        /// Lookup by RPS goes through the protocol query, so the request it sends carries
        /// NumeroProtocolo rather than the RPS number and series.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
