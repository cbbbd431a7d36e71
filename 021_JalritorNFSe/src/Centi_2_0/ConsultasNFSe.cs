/*
 * Queries a municipal NFSe service for the note issued from the entity's RPS and writes the result
 * back onto the Nfse entity. Consultar_NFSePorRPS builds a ConsultarNfseRpsEnvio from the issuer
 * and RPS data and serializes it to XML. It then strips the declaration and the xsd/xsi namespace
 * declarations, saves the request and sends it through Transmissao.ConsultarNFSe.
 * ProcessaRetorno_NFSePorRPS treats an InfNfse element as success and copies numbers, codes,
 * values and the Nfse node to disk, joins any MensagemRetorno texts into SituacaoInfo, and throws
 * otherwise. The lot status and lot queries reuse the same RPS query.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.Centi_2_0.Serializacao.servico_nfse;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Evvavex.Serialization.Xml;
using Evvavex.Util;

namespace Jalritor.NFS_e.Centi_2_0
{
    internal sealed class ConsultasNFSe : ConsultasV2
    {
        /// <summary>
        /// Holds the request built by the current query; it must be set before
        /// SalvarXMLEnvioPrefeitura runs, because that method writes this object rather than the
        /// XML document to disk.
        /// </summary>
        private ConsultarNfseRpsEnvio _consultarNfseRpsEnvio;

        internal ConsultasNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
            : base(servicoNfse, nfse, certificado, path_Arquivos)
        { }

        #region [ Consulta NFSe Por RPS ]
        internal override void Consultar_NFSePorRPS()
        {
            _consultarNfseRpsEnvio = MontaDadosConsultaNFSeEnvio();

            XmlDocument xmlDoc = XmlHelper.Serialize(_consultarNfseRpsEnvio);

            // An empty serialization sends nothing and only marks the entity as Inconformidade.
            if (!string.IsNullOrWhiteSpace(xmlDoc.OuterXml))
            {
                // Takes the document's second child node, which is the root element when the first
                // child is the XML declaration, and applies the character substitution to that
                // root's children.
                xmlDoc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                // Runs before saving and sending, so RetornoXML and the transmitted body both
                // carry the stripped text.
                RemoveSchemasPadrao(xmlDoc);
                SalvarXMLEnvioPrefeitura(xmlDoc);
                var retornoEnvio = TransmitirConsultaNFSe(xmlDoc);
                ProcessaRetorno_NFSePorRPS(retornoEnvio);

            }
            else
            {
                Nfse.SituacaoInfo = "Ocorre um erro ao processar a NFSe.";
                Nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            }
        }
        #endregion

        #region [ Processar Retorno NFSePorRPS ]
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlRetornoDoc = XMLHelper.CarregarXmlMemoria(xmlRetorno, false);

            // Starts as Processado_Com_Erro with empty info; only the InfNfse branch raises this
            // to success, and the MensagemRetorno branch appends to the emptied SituacaoInfo.
            Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            Nfse.SituacaoInfo = "";

            if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "InfNfse"))
            {
                var elementoInfNfse = XMLHelper.FindNode(xmlRetornoDoc.ChildNodes, "InfNfse");
                if (elementoInfNfse != null)
                {
                    // If the reply names a tomador whose document differs from this entity's
                    // client, the RPS number and series already belong to another note, so the
                    // query throws instead of adopting that note.
                    var identificaoTomador = XMLHelper.FindNode(elementoInfNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificaoTomador != null)
                    {
                        var cpfCnpj = XMLHelper.FindNode(identificaoTomador.ChildNodes, "CpfCnpj");
                        if (cpfCnpj != null)
                        {
                            string cpfCnpjRetorno = string.Empty;

                            var cpf = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    cpfCnpjRetorno = cpf.InnerText;

                            // Checked after Cpf, so a non-empty Cnpj wins when both are present.
                            var cnpj = XMLHelper.FindNode(cpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpjRetorno = cnpj.InnerText;

                            if (!string.IsNullOrEmpty(cpfCnpjRetorno))
                            {
                                // Punctuation is stripped before an exact comparison, e.g.
                                // "11.222.333/0001-44" becomes "11222333000144", so Cli_CPF_CNPJ
                                // must already hold digits only to match.
                                if (!cpfCnpjRetorno.SomenteNumeros().Equals(Nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException($"Número de RPS: {Nfse.NumeroNota}, Série: {Nfse.SerieRPS} já utilizado. Verifique a configuração de numeração da nota!");
                            }
                        }
                    }

                    // A non-empty Numero overwrites NumeroNFSe, which also names the distribution
                    // file below.
                    var numeroNota = XMLHelper.FindNode(elementoInfNfse.ChildNodes, "Numero").InnerText;
                    if (!string.IsNullOrEmpty(numeroNota))
                        Nfse.NumeroNFSe = numeroNota;
                }

                // Success is set whenever an InfNfse tag exists, even if FindNode returned null
                // and the tomador and number checks were skipped.
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                Nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                Nfse.RetornoXML = xmlRetorno;

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "CodigoVerificacao"))
                    Nfse.Codigo_Verificacao = XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "CodigoVerificacao", 0);

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "InfNfse"))
                {
                    // Only a non-blank Id replaces NumeroProtocolo, so an earlier value is kept
                    // otherwise.
                    var atributoId = xmlRetornoDoc.GetElementsByTagName("InfNfse")[0].Attributes["Id"]?.Value;
                    if (!string.IsNullOrWhiteSpace(atributoId))
                    {
                        Nfse.NumeroProtocolo = xmlRetornoDoc.GetElementsByTagName("InfNfse")[0].Attributes["Id"]?.Value;
                    }
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "OutrasInformacoes"))
                {
                    var outrasInfoNfse = XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "OutrasInformacoes", 0);
                    // The Contains check keeps repeated queries from appending the same text
                    // twice; each append adds a leading space.
                    if (!Nfse.MensagemAdicional.Contains(outrasInfoNfse)) Nfse.MensagemAdicional += $" {outrasInfoNfse}";

                    Nfse.OutrasInformacoes = outrasInfoNfse;
                    Nfse.LinkNfse = outrasInfoNfse;   // link da nota que esta no retorno                      
                }

                // For example, NumeroNFSe "123" and CodEmpresas 5 give "NFSe_123_5.xml" under
                // NFSe_Distribuicao.
                var arqNFSe = $"NFSe_{Nfse.NumeroNFSe}_{Nfse.CodEmpresas}.xml";
                var localXmlNFSe = PathArquivos.NFSe_Distribuicao + "\\" + arqNFSe;

                var xmlNFSeProcessada = string.Empty;
                //Verifica se existe o nó Nfse no retorno
                if (xmlRetornoDoc.GetElementsByTagName("Nfse").Count > 0)
                    xmlNFSeProcessada = xmlRetornoDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(xmlNFSeProcessada))
                {
                    // LoadXml replaces the whole document with the Nfse node, so the Aliquota,
                    // ValorIss, BaseCalculo and ValorLiquidoNfse lookups below search only that
                    // node; without an Nfse node they search the full reply.
                    xmlRetornoDoc.LoadXml(xmlNFSeProcessada);
                    xmlRetornoDoc.Save(localXmlNFSe);
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "Aliquota"))
                {
                    // Each value is taken from the first matching tag (index 0) and converted by
                    // ConversorHelper.RetornaValorDecimal.
                    Nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "Aliquota", 0));
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "ValorIss"))
                {
                    Nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "ValorIss", 0));
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "BaseCalculo"))
                {
                    Nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "BaseCalculo", 0));
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "ValorLiquidoNfse"))
                {
                    Nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "ValorLiquidoNfse", 0));
                }
            }
            else if (xmlRetornoDoc.GetElementsByTagName("MensagemRetorno").Count > 0)
            {
                var listaErros = xmlRetornoDoc.GetElementsByTagName("MensagemRetorno");
                foreach (XmlNode no in listaErros)
                {

                    Nfse.SituacaoInfo += no.InnerText;
                    // ReferenceEquals compares node identity, so newlines go between messages but
                    // not after the last; with messages A and B, SituacaoInfo becomes "A\nB".
                    if (!ReferenceEquals(listaErros[listaErros.Count - 1], no))
                        Nfse.SituacaoInfo += Environment.NewLine;

                }
            }
            else // Quando existe retorno em branco
            {
                // Reached when the reply has neither InfNfse nor MensagemRetorno, including an
                // empty reply.
                throw new NFSeCustomException($"O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {Nfse.NumeroNota}, Série: {Nfse.SerieRPS}. Contate o Suporte!");
            }
        }
        #endregion

        #region [ Monta Dados Envio Consulta Por RPS ]
        private ConsultarNfseRpsEnvio MontaDadosConsultaNFSeEnvio()
        {
            ConsultarNfseRpsEnvio consultaNFSe = new ConsultarNfseRpsEnvio();
            consultaNFSe.Prestador = new tcIdentificacaoPrestador
            {
                CpfCnpj = new tcCpfCnpj
                {
                    ItemElementName = Nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                    Item = Nfse.Emi_CPF_CNPJ
                },
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal
            };

            var numeroRps = 0L;
            // A non-numeric NumeroRPS becomes 0, and leading zeros are dropped, so "007" is sent
            // as "7".
            numeroRps = long.TryParse(Nfse.NumeroRPS, out numeroRps) ? numeroRps : 0;

            consultaNFSe.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRps.ToString(),
                Serie = Nfse.SerieRPS,
                Tipo = Convert.ToSByte(Nfse.TipoRPS)
            };

            return consultaNFSe;
        }
        #endregion

        #region [ Transmitir Consulta NFSe ]
        private string TransmitirConsultaNFSe(XmlDocument consultarNfseRpsEnvio)
        {
            // A new Transmissao is built for each call; the UF and municipality become path
            // segments of the query URL.
            return new Transmissao(this.ServicoNfse, this.Certificado).ConsultarNFSe(consultarNfseRpsEnvio, Nfse.Emi_Estado, Nfse.Emi_Municipio);
        }
        #endregion

        #region [ Consulta Situacao Lote ]
        /// <summary>
        /// Both lot operations run the same RPS query; no lot-level request is built.
        /// </summary>
        internal override void Consultar_SituacaoLote()
        {
            Consultar_NFSePorRPS();
        }
        #endregion

        #region [ Consultar Lote RPS ]

        internal override void Consultar_LoteRPS()
        {
            Consultar_NFSePorRPS();
        }
        #endregion

        #region [ Remover Schemas Padroes da XML ]
        private void RemoveSchemasPadrao(XmlDocument xml)
        {
            // Each assignment reparses the document, so it throws if an xsd: or xsi: prefix is
            // still in use after its declaration is removed.
            xml.InnerXml = xml.InnerXml.Replace(@"<?xml version=""1.0"" encoding=""utf-8""?>", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace(@"xmlns:xsd=""http://www.w3.org/2001/XMLSchema""", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace(@"xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""", string.Empty);
        }
        #endregion

        #region [ Salvar XML de Envio ]
        /// <summary>
        /// RetornoXML receives the cleaned request text, while the file on disk is serialized again
        /// from _consultarNfseRpsEnvio.
        /// </summary>
        private void SalvarXMLEnvioPrefeitura(XmlDocument xml)
        {
            Nfse.RetornoXML = xml.OuterXml;
            // For example, NumeroNota 10 and CodEmpresas 5 give "consulta_nfse_por_rps_10_5.xml"
            // under NFSe_Consulta.
            string nomeXml = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas);

            string arquivo1 = System.IO.Path.Combine(PathArquivos.NFSe_Consulta, nomeXml);

            XMLHelper.SalvaClasseDiscoSerializadaXml(arquivo1, _consultarNfseRpsEnvio);

        }
        #endregion

    }
}
