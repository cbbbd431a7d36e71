/*
 * Queries a municipal NFSe web service about one note and copies the answer onto the CAD_NFSe it
 * was given. Each entry point builds a request object, either by RPS identity or by a one-note
 * NFSe number range. It serializes that request to a temporary XML file under the configured query
 * folder, reloads and rewrites the file with SubstituiCaracteresHTML applied, posts it with
 * Transmissao and then parses the reply. Reply parsing sets Situacao, SituacaoInfo, NFSe number,
 * verification code and tax values on the note and saves the returned Nfse element to the
 * distribution folder, or it throws NFSeCustomException. The temporary file is deleted only after
 * the reply has been processed without an exception.
 */
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using servico_nfse = Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse;
using System;
using System.Text;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.NFS_e.Agile_1_0
{
    /// <summary>
    /// Overrides of the Consultas entry points for this provider; _servicoNfse, inherited from
    /// Consultas, supplies the UnidadeGestora and, through Transmissao, the endpoint URLs.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        /// <summary>
        /// Sends the by-RPS request built by ConsultaPorRps to the lot-query endpoint
        /// (URLConsultarLoteRPS) and hands the reply to ProcessaRetorno_SituacaoLote, which can
        /// start a further ConsultaNFSe query.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            servico_nfse.ConsultarNfseRpsEnvio consultarNFSeRPS = ConsultaPorRps(nfse);

            var fileName = String.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var fullPath = path_Arquivos.NFSe_Consulta + @"\" + fileName;
            XmlSerializer serializer = new XmlSerializer(typeof(servico_nfse.ConsultarNfseRpsEnvio));
            // FileMode.Create overwrites any file left by an earlier query for the same NumeroNota
            // and CodEmpresas.
            Stream file = new FileStream(fullPath, FileMode.Create);
            StreamWriter writer = new StreamWriter(file, Encoding.UTF8);
            // Serialization writes directly to the FileStream, which must be closed before
            // XmlDocument.Load reopens the same path below.
            serializer.Serialize(file, consultarNFSeRPS);
            file.Close();

            if (File.Exists(fullPath))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(fullPath);

                // Index 1 is the root element because the serializer writes the XML declaration as
                // node 0; the substitution is applied to the root's children and saved, so the
                // file and the posted document match.
                doc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                doc.Save(fullPath);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // ConsultarLoteRpsEnvio pauses five seconds before posting and returns the reply
                // as an XML string; a transport or parse failure propagates and leaves the
                // temporary file on disk.
                var xmlRetorno = transmissao.ConsultarLoteRpsEnvio(doc);

                ProcessaRetorno_SituacaoLote(xmlRetorno, nfse, certificado, path_Arquivos);

                File.Delete(fullPath);
            }
        }

        /// <summary>
        /// Builds the request shared by the lot query and the NFSe-by-RPS query: provider identity
        /// plus RPS number, series and type, all taken from nfse.
        /// </summary>
        private servico_nfse.ConsultarNfseRpsEnvio ConsultaPorRps(CAD_NFSe nfse)
        {
            var consultarNFSeRPS = new servico_nfse.ConsultarNfseRpsEnvio();
            consultarNFSeRPS.Versao = "1.00";
            consultarNFSeRPS.UnidadeGestora = this._servicoNfse.UnidadeGestora;

            var identificacaoPrestador = consultarNFSeRPS.IdentificacaoPrestador = new servico_nfse.tcIdentificacaoPrestador();
            var cpfCnpj = new servico_nfse.tcCpfCnpj();
            cpfCnpj.ItemElementName = servico_nfse.ItemChoiceType.Cnpj;
            // Always tagged as Cnpj and left-padded to 14 characters, e.g. "1234567000190" becomes
            // "01234567000190"; a value already 14 or more characters long is unchanged.
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            identificacaoPrestador.CpfCnpj = cpfCnpj;
            identificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            var identificacaoRPS = consultarNFSeRPS.IdentificacaoRps = new servico_nfse.tcIdentificacaoRps();

            long numeroRPS = 0;
            numeroRPS = long.TryParse(nfse.NumeroRPS, out numeroRPS) ? numeroRPS : 0;
            var items = new System.Collections.Generic.List<string>();

            // ItemsElementName and Items are parallel arrays: Numero, Serie, Tipo must stay in the
            // same order as the three values added below, or each value is emitted under the wrong
            // element.
            identificacaoRPS.ItemsElementName = new servico_nfse.ItemsChoiceType3[] { servico_nfse.ItemsChoiceType3.Numero, servico_nfse.ItemsChoiceType3.Serie, servico_nfse.ItemsChoiceType3.Tipo };
            // The RPS number is sent exactly as stored in nfse.NumeroRPS.
            items.Add(nfse.NumeroRPS);
            // For municipality code 5107602 the series is the fixed text "Unica"; every other code
            // sends nfse.SerieRPS.
            if (nfse.Emi_Cod_MunicipioIBGE == 5107602)
                items.Add("Unica");
            else
                items.Add(nfse.SerieRPS);

            // TipoRPS "1" maps to "-2" and every other value to "-4".
            items.Add(nfse.TipoRPS.ToString() == "1" ? "-2" : "-4");
            identificacaoRPS.Items = items.ToArray();

            // The company token goes into the prestador's choice Item, next to CpfCnpj and
            // InscricaoMunicipal.
            identificacaoPrestador.Item = nfse.TokenNFSeEmpresa;

            return consultarNFSeRPS;
        }

        /// <summary>
        /// Municipality code 5108501 is queried by NFSe number range; every other code is queried
        /// by RPS identity.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            if (nfse.Emi_Cod_MunicipioIBGE != 5108501)
                this.ConsultaNFSePorRPS(nfse, certificado, path_Arquivos);
            else
                this.Consultar_NFSePorFaixa(nfse, certificado, path_Arquivos);
        }

        /// <summary>
        /// Same file and transmission steps as Consultar_LoteRPS, but posted to the NFSe-by-RPS
        /// endpoint and read by ProcessaRetorno_NFSePorRPS, which fills the note's fields or
        /// throws.
        /// </summary>
        private void ConsultaNFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            servico_nfse.ConsultarNfseRpsEnvio consultarNFSeRPS = ConsultaPorRps(nfse);

            var fileName = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var fullPath = path_Arquivos.NFSe_Consulta + @"\" + fileName;
            XmlSerializer serializer = new XmlSerializer(typeof(servico_nfse.ConsultarNfseRpsEnvio));
            Stream file = new FileStream(fullPath, FileMode.Create);
            StreamWriter writer = new StreamWriter(file, Encoding.UTF8);
            serializer.Serialize(file, consultarNFSeRPS);
            file.Close();

            if (File.Exists(fullPath))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(fullPath);

                doc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                doc.Save(fullPath);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(doc);

                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
                File.Delete(fullPath);
            }
        }

        /// <summary>
        /// Queries by NFSe number rather than RPS, so nfse.NumeroNFSe must already be set; it uses
        /// the same temporary file name, endpoint and reply handling as ConsultaNFSePorRPS.
        /// </summary>
        public void Consultar_NFSePorFaixa(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            servico_nfse.ConsultarNfseFaixaEnvio consultarNFSeRPS = this.Gera_NFSePorFaixa(nfse);

            var fileName = String.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var fullPath = path_Arquivos.NFSe_Consulta + @"\" + fileName;
            XmlSerializer serializer = new XmlSerializer(typeof(servico_nfse.ConsultarNfseFaixaEnvio));
            Stream file = new FileStream(fullPath, FileMode.Create);
            StreamWriter writer = new StreamWriter(file, Encoding.UTF8);
            serializer.Serialize(file, consultarNFSeRPS);
            file.Close();

            if (File.Exists(fullPath))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(fullPath);

                doc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                doc.Save(fullPath);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = transmissao.ConsultarNFSeRpsEnvio(doc);

                ProcessaRetorno_NFSePorRPS(xmlRetorno, nfse, path_Arquivos);
                File.Delete(fullPath);
            }
        }

        /// <summary>
        /// When the reply contains an Nfse element the note is marked successful and its number,
        /// verification code, extra information and tax values are copied; otherwise
        /// NFSeCustomException is thrown.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // The note starts as failed, so an exception thrown further down leaves it marked with
            // an error instead of an earlier success.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlDoc.GetElementsByTagName("Nfse").Count > 0)
            {
                var nfseNode = XMLHelper.FindNode(xmlDoc.ChildNodes, "Nfse");

                // TAG_RET is empty, so every lookup uses bare element names with no prefix.
                var TAG_RET = string.Empty;
                if (nfseNode != null)
                {
                    // The tomador document check is skipped when Cli_Estado is "EX".
                    if (nfse.Cli_Estado != "EX")
                    {
                        var identificacaoTomadorNode = XMLHelper.FindNode(nfseNode.ChildNodes, TAG_RET + "IdentificacaoTomador");
                        if (identificacaoTomadorNode != null)
                        {
                            var cpfCnpj = XMLHelper.FindNode(identificacaoTomadorNode.ChildNodes, TAG_RET + "CpfCnpj");
                            if (cpfCnpj != null)
                            {
                                var Cli_CPF_CNPJ = string.Empty;
                                var Cpf = XMLHelper.FindNode(cpfCnpj.ChildNodes, TAG_RET + "Cpf");
                                if (Cpf != null)
                                {
                                    if (!string.IsNullOrEmpty(Cpf.InnerText))
                                        Cli_CPF_CNPJ = Cpf.InnerText;
                                }
                                // Cnpj is read after Cpf, so when both are present and non-empty
                                // the Cnpj value is the one compared.
                                var Cnpj = XMLHelper.FindNode(cpfCnpj.ChildNodes, TAG_RET + "Cnpj");
                                if (Cnpj != null)
                                {
                                    if (!string.IsNullOrEmpty(Cnpj.InnerText))
                                        Cli_CPF_CNPJ = Cnpj.InnerText;
                                }

                                if (!string.IsNullOrEmpty(Cli_CPF_CNPJ))
                                {
                                    // Exact, case-sensitive comparison: any difference, including
                                    // formatting or leading zeros, is treated as the RPS already
                                    // belonging to another note and aborts before any success
                                    // state is set.
                                    if (!Cli_CPF_CNPJ.Equals(nfse.Cli_CPF_CNPJ))
                                        throw new NFSeCustomException($"Número de RPS: {nfse.NumeroNota}, Série: {nfse.SerieRPS} já utilizado. Verifique a configuração de numeração da nota!");
                                }
                            }
                        }

                    }

                    // Numero is searched only among the Nfse node's direct children; an empty
                    // value keeps the note's existing NumeroNFSe.
                    var nfseNumero = XMLHelper.FindNode(nfseNode.ChildNodes, TAG_RET + "Numero").InnerText;
                    if (!string.IsNullOrEmpty(nfseNumero))
                        nfse.NumeroNFSe = nfseNumero;
                }

                #region [//Processa retorno da NFSe//]

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                // obtem o código de verificação
                if (xmlDoc.GetElementsByTagName(TAG_RET + "CodigoAutenticidade").Count > 0)
                {
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName(TAG_RET + "CodigoAutenticidade")[0].InnerText;
                }

                // Verifica OutrasInformacoes
                if (xmlDoc.GetElementsByTagName(TAG_RET + "OutrasInformacoes").Count > 0)
                {
                    string _OutInf = xmlDoc.GetElementsByTagName(TAG_RET + "OutrasInformacoes")[0].InnerText;
                    // Appending only when the text is not already contained keeps repeated queries
                    // from duplicating it in MensagemAdicional.
                    if (!nfse.MensagemAdicional.Contains(_OutInf))
                        nfse.MensagemAdicional += $" {_OutInf}";

                    nfse.OutrasInformacoes = _OutInf;
                    nfse.LinkNfse = _OutInf;
                }

                // NumeroNFSe here is the value possibly just updated from the reply.
                var fileName = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                var fullPath = path_Arquivos.NFSe_Distribuicao + @"\" + fileName;

                var xmlConteudo = string.Empty;
                if (xmlDoc.GetElementsByTagName(TAG_RET + "Nfse").Count > 0)
                    xmlConteudo = xmlDoc.GetElementsByTagName(TAG_RET + "Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlConteudo))
                {
                    // From here xmlDoc holds only the first Nfse element, so the tax lookups below
                    // search inside that note; RetornoXML already keeps the full reply.
                    xmlDoc.LoadXml(xmlConteudo);
                    xmlDoc.Save(fullPath);
                }

                // obtem a aliquota do iss
                if (xmlDoc.GetElementsByTagName(TAG_RET + "AliquotaISSQN").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName(TAG_RET + "AliquotaISSQN")[0].InnerText);
                }

                // obtem o valor do iss
                if (xmlDoc.GetElementsByTagName(TAG_RET + "ValorISSQNCalculado").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName(TAG_RET + "ValorISSQNCalculado")[0].InnerText);
                }

                // obtem a base de calculo
                if (xmlDoc.GetElementsByTagName(TAG_RET + "ValorBaseCalculoISSQN").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName(TAG_RET + "ValorBaseCalculoISSQN")[0].InnerText);
                }

                // obtem o valor líquido
                if (xmlDoc.GetElementsByTagName(TAG_RET + "ValorLiquido").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName(TAG_RET + "ValorLiquido")[0].InnerText);
                }

                #endregion
            }
            else
            {
                throw new NFSeCustomException($"O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {nfse.NumeroNota}, Série: {nfse.SerieRPS}. Contate o Suporte!");
            }
        }

        /// <summary>
        /// Initial and final numbers are both nfse.NumeroNFSe, so the range covers exactly one
        /// note; provider identity is built as in ConsultaPorRps.
        /// </summary>
        private servico_nfse.ConsultarNfseFaixaEnvio Gera_NFSePorFaixa(CAD_NFSe nfse)
        {
            var consultarNFSeRPS = new servico_nfse.ConsultarNfseFaixaEnvio();
            consultarNFSeRPS.Versao = "1.00";
            consultarNFSeRPS.UnidadeGestora = this._servicoNfse.UnidadeGestora;

            var identificacaoPrestador = consultarNFSeRPS.IdentificacaoPrestador = new servico_nfse.tcIdentificacaoPrestador();
            var cpfCnpj = new servico_nfse.tcCpfCnpj();
            cpfCnpj.ItemElementName = servico_nfse.ItemChoiceType.Cnpj;
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            identificacaoPrestador.CpfCnpj = cpfCnpj;
            identificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            identificacaoPrestador.Item = nfse.TokenNFSeEmpresa;

            consultarNFSeRPS.NumeroNfseInicial = nfse.NumeroNFSe;
            consultarNFSeRPS.NumeroNfseFinal = nfse.NumeroNFSe;

            return consultarNFSeRPS;
        }

        /// <summary>
        /// Dispatches exactly like Consultar_NFSePorRPS, so a situation query is answered by an
        /// NFSe query instead of Consultar_LoteRPS.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            if (nfse.Emi_Cod_MunicipioIBGE != 5108501)
                this.ConsultaNFSePorRPS(nfse, certificado, path_Arquivos);
            else
                this.Consultar_NFSePorFaixa(nfse, certificado, path_Arquivos);
        }

        /// <summary>
        /// Interprets a lot-query reply and may chain a ConsultaNFSe query; a reply with
        /// CodigoAutenticidade but no SituacaoNfse repeats the lot query only when the note is
        /// already marked as failed.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // A reply without CodigoAutenticidade is treated as not processed, whatever else it
            // contains.
            if (xmlDoc.GetElementsByTagName("CodigoAutenticidade").Count == 0)
            {
                nfse.SituacaoInfo = "2 – Não Processado";
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            }
            else if (xmlDoc.GetElementsByTagName("SituacaoNfse").Count > 0)
            {
                String situacao = String.Empty;
                // Takes the first Codigo element anywhere in the reply.
                situacao = xmlDoc.GetElementsByTagName("Codigo")[0].InnerText;

                // Codes "-2" and "-8" both mark success and then call ConsultaNFSe.Consultar with
                // Servico_consultar_nfse_rps; any other code leaves Situacao and SituacaoInfo
                // unchanged.
                switch (situacao)
                {
                    case "-2": //cancelada
                        nfse.SituacaoInfo = "5 – Nfse cancelada";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case "-8": //ativa
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }
            else
                if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Erro)
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
        }


    }
}
