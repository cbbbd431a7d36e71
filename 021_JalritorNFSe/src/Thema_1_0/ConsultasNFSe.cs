/*
 * Builds three queries for a service invoice record and writes the municipal reply back onto the
 * same CAD_NFSe object: lot status by protocol, invoice by RPS, and lot by protocol. Each query
 * follows one path. A Gera_ method fills a serializable request from the record, which is then
 * serialized to a file under NFSe_Consulta. The file is reloaded, cleaned with
 * SubstituiCaracteresHTML, saved, sent through a new Transmissao, and its reply string is handed
 * to a ProcessaRetorno_ method before the file is deleted. The lot reply handler may start a
 * follow-up ConsultaNFSe query that fills the record further.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Thema_1_0.Serializacao.servico_nfse;

namespace Jalritor.NFS_e.Thema_1_0
{
    /// <summary>
    /// Every Transmissao built here uses _servicoNfse, which comes from the base class and holds
    /// the URLs for each operation.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        #region Situação do Lote
        /// <summary>
        /// Returns nothing; the outcome is written into nfse by ProcessaRetorno_SituacaoLote.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarSituacaoLoteRpsEnvio oConsulta = Gera_SituacaoLote(nfse);

            // For nota 15 and empresa 3 the name is consulta_situacao_lote_15_3.xml;
            // FileMode.Create overwrites an earlier file of that name.
            string nomeArquivo = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;
            XmlSerializer x = new XmlSerializer(typeof(ConsultarSituacaoLoteRpsEnvio));
            Stream stream = new FileStream(path, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, System.Text.Encoding.UTF8);
            x.Serialize(stream, oConsulta);
            stream.Close();

            // If the file is missing, the method returns without sending anything or touching
            // nfse.
            if (File.Exists(path))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(path);
                // XmlSerializer writes an XML declaration first, and PreserveWhitespace is off, so
                // index 1 is the root element; its children are cleaned and saved before sending.
                xmlDoc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xmlDoc.Save(path);

                Transmissao oTransmissao = new Transmissao(_servicoNfse, certificado);
                var retorno = oTransmissao.ConsultarSituacaoLoteRpsEnvio(xmlDoc);

                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);

                // Deletion happens only after the reply is processed, so an exception from
                // transmission or processing leaves the file on disk.
                File.Delete(path);
            }
        }

        /// <summary>
        /// Shared by the lot status and lot queries. The Situacao switch runs first and the error
        /// block second. With no newline before the first error, errors are appended straight onto
        /// the switch text, e.g. "3 – Processado com Erro" + "Erro:E1 | ...".
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The reply is cleaned before LoadXml, which throws on malformed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Only the first Situacao element in the whole document is read, at any depth.
            if (xmlDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                string situacao = xmlDoc.GetElementsByTagName("Situacao")[0].InnerText;
                // Codes other than 1 to 5 leave Situacao and SituacaoInfo as they were.
                switch (situacao)
                {
                    case "1":// – Não Recebido
                        nfse.SituacaoInfo = "1 - Não Recebido";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
                        break;
                    case "2":// – Não Processado
                        nfse.SituacaoInfo = "2 – Não Processado";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
                        break;
                    case "3":// – Processado com Erro
                        nfse.SituacaoInfo = "3 – Processado com Erro";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;
                    case "4":// – Processado com Sucesso;
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        // On success, the invoice itself is fetched by RPS through ConsultaNFSe,
                        // which updates the same record.
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                    // Code 5 also sets Processado_Com_Sucesso, with its own text, and runs the
                    // same follow-up query as code 4.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }

            // Codigo, Mensagem and Correcao are matched by position. This assumes each error
            // carries a Mensagem, or the indexer throws.
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string codigoErro = string.Empty;
                string mensagemErro = string.Empty;
                string correcaoErro = string.Empty;
                // The Codigo count is taken once; i walks Codigo, Mensagem and Correcao together,
                // and a missing Correcao at position i leaves that field empty.
                for (int x = xmlDoc.GetElementsByTagName("Codigo").Count, i = 0; i < x; i++)
                {
                    codigoErro = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagemErro = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcaoErro = string.Empty;

                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcaoErro = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}",
                    codigoErro, mensagemErro, correcaoErro);
                }

                // Only the last code in the list is tested; E92 discards all accumulated text and
                // marks the record Aguardando.
                if (codigoErro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 as the last code is treated like situation 4, including the
                // follow-up query by RPS.
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }
            else if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
            {
                ConsultaNFSe consulta = new ConsultaNFSe();
                consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
            }
        }

        /// <summary>
        /// The request carries only the protocol and the provider's CNPJ and inscription.
        /// </summary>
        private ConsultarSituacaoLoteRpsEnvio Gera_SituacaoLote(CAD_NFSe nfse)
        {
            ConsultarSituacaoLoteRpsEnvio ret = new ConsultarSituacaoLoteRpsEnvio();

            tcIdentificacaoPrestador IdentificacaoPrestador = ret.Prestador = new tcIdentificacaoPrestador();

            ret.Protocolo = nfse.NumeroProtocolo;

            IdentificacaoPrestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long result = 0;
            // A non-numeric or empty inscription becomes "0", and a numeric one loses leading
            // zeros, e.g. "00123" becomes "123".
            result = long.TryParse(nfse.Emi_Inscricao_Municipal, out result) ? result : 0;
            IdentificacaoPrestador.InscricaoMunicipal = result.ToString();

            return ret;
        }
        #endregion

        #region Consulta NFSe por RPS
        /// <summary>
        /// Same pipeline as the lot status query, but the reply handler takes no certificate, so no
        /// follow-up query is started.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarNfseRpsEnvio oConsulta = Gera_NFSePorRPS(nfse);

            string nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;
            XmlSerializer x = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));
            Stream stream = new FileStream(path, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, System.Text.Encoding.UTF8);
            x.Serialize(stream, oConsulta);
            stream.Close();

            if (File.Exists(path))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(path);
                xmlDoc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xmlDoc.Save(path);

                Transmissao oTransmissao = new Transmissao(_servicoNfse, certificado);
                var retorno = oTransmissao.ConsultarNFSeRpsEnvio(xmlDoc);

                ProcessaRetorno_NFSePorRPS(retorno, nfse, path_Arquivos);

                File.Delete(path);
            }
        }
        /// <summary>
        /// The record starts pessimistic, as Processado_Com_Erro with empty text, and then follows
        /// one of three outcomes: InfNfse means success, Codigo means an error list, and neither
        /// throws.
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
                //Trata o retorno do tomador
                XmlNode infNfse = XMLHelper.FindNode(xmlDoc.ChildNodes, "InfNfse");
                if (infNfse != null)
                {
                    XmlNode identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        XmlNode cpfCnpjTomador = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpjTomador != null)
                        {
                            string _cpfCnpj = string.Empty;

                            var cpf = XMLHelper.FindNode(cpfCnpjTomador.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    _cpfCnpj = cpf.InnerText;
                            }

                            // Cnpj is read after Cpf, so when both are filled the Cnpj value wins.
                            var cnpj = XMLHelper.FindNode(cpfCnpjTomador.ChildNodes, "Cnpj");
                            if(cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    _cpfCnpj = cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(_cpfCnpj))
                            {
                                // A tomador document that differs from the record's client is
                                // reported as the RPS number and series already being in use; the
                                // throw leaves Situacao at Processado_Com_Erro.
                                if(!_cpfCnpj.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    // An empty Numero keeps the existing NumeroNFSe.
                    string numero = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;

                    if (!string.IsNullOrEmpty(numero))
                        nfse.NumeroNFSe = numero;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (xmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (xmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string linkNFSe = xmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The link is appended to MensagemAdicional with a leading space only once, so
                    // repeated queries do not duplicate it.
                    if (!nfse.MensagemAdicional.Contains(linkNFSe))
                        nfse.MensagemAdicional += string.Format(" {0}", linkNFSe);
                    nfse.OutrasInformacoes = linkNFSe;
                    nfse.LinkNfse = linkNFSe;
                }

                //Gera o xml protocolado
                string nomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string path = path_Arquivos.NFSe_Distribuicao + "\\" + nomeArquivo;

                string xmlNFSeDistribuicao = string.Empty;
                if (xmlDoc.GetElementsByTagName("Nfse").Count > 0)
                    xmlNFSeDistribuicao = xmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNFSeDistribuicao))
                {
                    // From here on, xmlDoc holds only the first Nfse fragment, so the field reads
                    // below search that fragment rather than the full reply.
                    xmlDoc.LoadXml(xmlNFSeDistribuicao);
                    xmlDoc.Save(path);
                }

                //Retorno dos Campos
                
                if (xmlDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                    // The reply gives the rate as a fraction, which is stored as a percentage:
                    // 0.05 becomes 5.
                    nfse.Ret_Aliquota = nfse.Ret_Aliquota * 100;
                }

                if (xmlDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }

            }
            else if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {

                //Armazena os erros
                string codigoErro = string.Empty;
                string mensagemErro = string.Empty;
                string correcaoErro = string.Empty;
                // Same accumulation as in the lot handler, except that SituacaoInfo starts empty
                // here.
                for (int x = xmlDoc.GetElementsByTagName("Codigo").Count, i = 0; i < x; i++)
                {
                    codigoErro = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagemErro = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcaoErro = string.Empty;

                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcaoErro = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}",
                    codigoErro, mensagemErro, correcaoErro);
                }

                // The last code being E92 or E178 replaces the text and marks the record
                // Aguardando.
                if (codigoErro.Equals("E92")
                    ||
                    codigoErro.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Here E10 or E010 changes only the text; Situacao stays Processado_Com_Erro and
                // no follow-up query runs.
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                }

            }
            else
            {
                // Raised when the reply has neither InfNfse nor any Codigo.
                throw new NFSeCustomException(string.Format(
                    "O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!",
                    nfse.NumeroNota,
                    nfse.SerieRPS));
            }
        }          

        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio ret = new ConsultarNfseRpsEnvio();

            tcIdentificacaoPrestador IdentificacaoPrestador = ret.Prestador = new tcIdentificacaoPrestador();

            IdentificacaoPrestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long result = 0;
            result = long.TryParse(nfse.Emi_Inscricao_Municipal, out result) ? result : 0;
            IdentificacaoPrestador.InscricaoMunicipal = result.ToString();

            tcIdentificacaoRps IdentificacaoRps = ret.IdentificacaoRps = new tcIdentificacaoRps();

            long numeroRps = 0;
            // The RPS number is normalized like the inscription: "0042" becomes "42", and
            // non-numeric text becomes "0".
            numeroRps = long.TryParse(nfse.NumeroRPS, out numeroRps) ? numeroRps : 0;
            IdentificacaoRps.Numero = numeroRps.ToString();
            IdentificacaoRps.Serie = nfse.SerieRPS;
            // Convert.ToSByte throws if TipoRPS does not fit a signed byte, from -128 to 127.
            IdentificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return ret;
        }        
        #endregion        

        #region Consulta da NFSe por recibo (Lote RPS)
        /// <summary>
        /// Queries the lot by protocol; the file name has no underscore before the note number,
        /// e.g. consulta_lote_rps15_3.xml.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio oConsulta = Gera_LoteRPS(nfse);

            string nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string path = path_Arquivos.NFSe_Consulta + "\\" + nomeArquivo;
            XmlSerializer x = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));
            Stream stream = new FileStream(path, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, System.Text.Encoding.UTF8);
            x.Serialize(stream, oConsulta);
            stream.Close();

            if (File.Exists(path))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(path);
                xmlDoc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                xmlDoc.Save(path);

                Transmissao oTransmissao = new Transmissao(_servicoNfse, certificado);
                var retorno = oTransmissao.ConsultarLoteRPSEnvio(xmlDoc);

                // The reply goes to the lot status handler, so Situacao codes, error lists and the
                // follow-up queries apply here as well.
                ProcessaRetorno_SituacaoLote(retorno, nfse, certificado, path_Arquivos);
                File.Delete(path);
            }
        }

        /// <summary>
        /// Builds the same prestador identification as Gera_SituacaoLote, with the protocol set
        /// last.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio ret = new ConsultarLoteRpsEnvio();

            tcIdentificacaoPrestador IdentificacaoPrestador = ret.Prestador = new tcIdentificacaoPrestador();

            IdentificacaoPrestador.Cnpj = nfse.Emi_CPF_CNPJ;
            long result = 0;
            result = long.TryParse(nfse.Emi_Inscricao_Municipal, out result) ? result : 0;
            IdentificacaoPrestador.InscricaoMunicipal = result.ToString();

            ret.Protocolo = nfse.NumeroProtocolo;

            return ret;
        }        
        #endregion

    }
}
