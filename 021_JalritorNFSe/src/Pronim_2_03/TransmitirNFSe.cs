/*
 * Builds a one-RPS batch from a CAD_NFSe record, writes it to a lot file, removes the XML
 * declaration and namespace attributes, signs it, sends it and reads the reply back into the same
 * record. GeraLote runs the builders in a fixed order. Gerar_tcLoteRps creates the lot header, and
 * Gerar_Lista_tcRps creates the single RPS and returns its declaration. The service, provider,
 * taker and construction builders then fill that declaration. ProcessaRetorno sets status, message
 * text, protocol and receipt date on nfse. Depending on the outcome, it or Transmitir_NFSe then
 * starts a follow-up query through ConsultaNFSe.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Util;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Pronim_2_03
{
    /// <summary>
    /// Sending side of this provider; uses the base class's _servicoNfse for the endpoint setup
    /// passed to Transmissao.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { }

        /// <summary>
        /// Results are reported only by mutating nfse (status, messages, protocol, RPS and lot
        /// numbers); nothing is returned.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The whole request object is built before any file is touched, so a validation
            // exception from a builder leaves no lot file behind.
            var lote = GeraLote(nfse);

            // For note 123 of company 5 the file is "nfse_lote_123_5.xml"; FileMode.Create
            // overwrites the file from an earlier attempt for the same note.
            string nomeArquivoLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoArquivoLote = path_Arquivos.NFSe_Lote + "\\" + nomeArquivoLote;
            XmlSerializer serializador = new XmlSerializer(typeof(Serializacao.servico_nfse.EnviarLoteRpsEnvio));
            Stream fs = new FileStream(caminhoArquivoLote, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, Encoding.UTF8);
            // Serialization goes straight to the file stream, and the stream is closed before the
            // same path is reopened as an XmlDocument.
            serializador.Serialize(fs, lote);
            fs.Close();

            // If the file is missing, nothing is signed or sent and nfse keeps its previous state.
            if (File.Exists(caminhoArquivoLote))
            {
                XmlDocument xmlLote = new XmlDocument();
                xmlLote.PreserveWhitespace = false;
                xmlLote.Load(caminhoArquivoLote);
                // Each InnerXml assignment re-parses the whole document. After these three
                // replacements the root element carries no default, xsd or xsi namespace
                // declarations.
                xmlLote.InnerXml = xmlLote.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                xmlLote.InnerXml = xmlLote.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/nfse.xsd\"", string.Empty);
                xmlLote.InnerXml = xmlLote.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

                // With the declaration gone, ChildNodes[0] is the root request element, so the
                // character substitution applies to the lot's content nodes.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlLote.ChildNodes[0].ChildNodes);

                // These elements carry the Id values set by the builders, for example "R42" on the
                // declaration and "L7" on the lot, which the signer references through the "Id"
                // attribute.
                List<string> listaTagId = new List<string> { "InfDeclaracaoPrestacaoServico", "LoteRps" };

                AssinarNFSe assinador = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlLote = assinador.Assinar(xmlLote, listaTagId, "Id");
                // Overwrites the unsigned file, so the saved lot is byte-for-byte the document
                // that is transmitted.
                xmlLote.Save(caminhoArquivoLote);

                var objTransmissao = new Transmissao(_servicoNfse, certificado);
                var retorno = objTransmissao.EnviarLoteRpsEnvio(xmlLote);

                // Parsing the reply decides whether the follow-up lot query below runs.
                ProcessaRetorno(retorno, nfse, certificado);
                // A reply accepted without errors but with no verification code yet, such as one
                // holding only a protocol, leads to a query of the lot by protocol.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade
                    && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Starts from Processado_Com_Sucesso and downgrades it when any Codigo element appears;
        /// protocol and date are copied only when present.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument retornoXml = new XmlDocument();
            retornoXml.LoadXml(xmlRetorno);

            if (retornoXml.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = retornoXml.GetElementsByTagName("Protocolo")[0].InnerText;

            if (retornoXml.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(retornoXml.GetElementsByTagName("DataRecebimento")[0].InnerText);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;


            // Any Codigo element at all marks the note as nonconforming, even before the
            // individual codes are inspected.
            if (retornoXml.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                var codigo = string.Empty;
                var mensagem = string.Empty;
                var correcao = string.Empty;

                // Each pass re-queries Codigo, Mensagem and Correcao by index, so the i-th
                // Mensagem and Correcao are assumed to pair with the i-th Codigo. A reply with
                // fewer Mensagem than Codigo elements throws here. Correcao is read only when one
                // exists at that index.
                for (int i = 0, limit = retornoXml.GetElementsByTagName("Codigo").Count; i < limit; i++)
                {
                    codigo = retornoXml.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = retornoXml.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (retornoXml.GetElementsByTagName("Correcao").Count > i)
                        correcao = retornoXml.GetElementsByTagName("Correcao")[i].InnerText;

                    // The first message is appended to whatever SituacaoInfo already held; only
                    // later messages get a newline separator. With codes A and B the result is two
                    // lines, "Erro:A | Mensagem:… | Correção:…" followed by the same for B.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // After the loop codigo holds only the last code, so this check and the next look
                // at the final error only. E92 replaces all accumulated text with the waiting
                // message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // A last code of E10 or E010 is treated as success and triggers a query by RPS to
                // fetch the issued note.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            // A reply that already contains an InfNfse is followed by a query by RPS regardless of
            // the status set above.
            if (retornoXml.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// The declaration returned by Gerar_Lista_tcRps must exist before the four later builders
        /// run; their return values are ignored because each attaches its element to infDps itself.
        /// </summary>
        private Serializacao.servico_nfse.EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.EnviarLoteRpsEnvio enviarLoteRpsEnvio = new Serializacao.servico_nfse.EnviarLoteRpsEnvio();;
            var loteRps = Gerar_tcLoteRps(enviarLoteRpsEnvio, nfse);
            var infDps = Gerar_Lista_tcRps(loteRps, nfse);

            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);
            Gerar_ConstrucaoCivil(infDps, nfse);

            return enviarLoteRpsEnvio;
        }

        /// <summary>
        /// Atualiza o objeto enviarLoteRps
        /// </summary>
        /// <param name="enviarLoteRps">Objeto a ser atualizado</param>
        /// <param name="nfse"></param>
        /// <returns>Elemento 'loteRps' do objeto enviarLoteRps</returns>
        private Serializacao.servico_nfse.tcLoteRps Gerar_tcLoteRps(Serializacao.servico_nfse.EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new Serializacao.servico_nfse.tcLoteRps();

            var numeroLote = nfse.NumeroLote;
            nfse.NumeroLote = numeroLote.ToString();

            // Ex: L1, L2, L3, etc...
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numeroLote.ToString());

            // Ex: 1, 2, 3, etc...
            enviarLoteRps.LoteRps.NumeroLote = numeroLote.ToString();

            enviarLoteRps.LoteRps.versao = "2.03";

            var cpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            // The issuer document is always tagged as Cnpj here and in Gerar_Prestador, whatever
            // its length.
            cpfCnpj.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = cpfCnpj;

            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            // Fixed at 1, which matches the one-element ListaRps that Gerar_Lista_tcRps creates.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }
        /// <summary>
        /// Atualiza lista de Rps
        /// </summary>
        /// <param name="loteRps"></param>
        /// <param name="nfse"></param>
        /// <returns>Elemento infRps de U_tcDeclaracaoPrestacaoServico</returns>
        private Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(Serializacao.servico_nfse.tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The converted number drives both the signing Id "R{n}" and IdentificacaoRps.Numero,
            // and it is written back to nfse.NumeroRPS so the record holds the value that was
            // sent.
            int numeroRps = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);

            loteRps.ListaRps = new Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico[1];
            Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico rps = new Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico();
            loteRps.ListaRps[0] = rps;

            var infDps = rps.InfDeclaracaoPrestacaoServico = new Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico();
            infDps.Id = string.Format("R{0}", numeroRps.ToString());

            var infRps = infDps.Rps = new Serializacao.servico_nfse.tcInfRps();
            var Serie = nfse.SerieRPS;
            int Tipo = 1;
            // A TipoRPS that does not parse falls back to 1. Convert.ToSByte throws for values
            // outside -128..127.
            Tipo = int.TryParse(nfse.TipoRPS.ToString(), out Tipo) ? Tipo : 1;
            infRps.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps
            {
                Numero = numeroRps.ToString(),
                Serie = Serie,
                Tipo = Convert.ToSByte(Tipo),
            };

            nfse.NumeroRPS = numeroRps.ToString();
            // The emission timestamp is the current local time, and Competencia is copied from it
            // further down.
            infRps.DataEmissao = System.DateTime.Now;
            // Always assigned, but written to the XML only when the regime code is positive.
            infDps.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            int optanteSimplesNacional = 2;
            // A non-numeric or empty Simples Nacional flag falls back to 2. Gerar_Servico later
            // reads the stored value, where 1 keeps the rate in the XML.
            optanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional) ? optanteSimplesNacional : 2;
            infDps.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);
            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            infDps.Competencia = infRps.DataEmissao;

            // Every RPS is sent with status 1.
            infRps.Status = 1;

            return infDps;
        }
        /// <summary>
        /// Atualiza _12_Servico_U_tcDeclaracaoPrestacaoServico
        /// </summary>
        /// <param name="infDps"></param>
        /// <param name="nfse"></param>
        /// <returns>Elemento 'Servico' de _1_U_tcDeclaracaoPrestacaoServico</returns>
        private Serializacao.servico_nfse.tcDadosServico Gerar_Servico(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var servico = infDps.Servico = new Serializacao.servico_nfse.tcDadosServico();
            var valores = servico.Valores = new Serializacao.servico_nfse.tcValoresDeclaracaoServico();

            // Formatting with "0.00" and parsing back rounds to two decimals; for example 10.456
            // becomes 10.46. The format and the parse both use the current culture.
            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));

            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Each Specified flag decides whether the optional element is written, so zero amounts
            // are left out of the XML.
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = nfse.PIS > 0;
            valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = nfse.Cofins > 0;
            valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = nfse.INSS > 0;
            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = nfse.IRRF > 0;
            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = nfse.CSLL > 0;
            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;

            // "t" or "T" gives 1 and anything else gives 2. The element is written only when some
            // ISS is actually retained.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                servico.ResponsavelRetencao = 2;
            }
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            // For these two municipalities the service municipality follows the incidence: "D"
            // uses the issuer's city and anything else uses the incidence city. All other issuers
            // always send their own city.
            if (nfse.Emi_Cod_MunicipioIBGE == 4322400) // Cod. Cidade Veranopólis
            {
                servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D"
                    ? nfse.Emi_Cod_MunicipioIBGE
                    : nfse.CodCidadeIBGEIncidenciaISSQN;
            }
            else if (nfse.Emi_Cod_MunicipioIBGE == 4308904) // Cod. Cidade Erechim
            {
                servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D"
                    ? nfse.Emi_Cod_MunicipioIBGE
                    : nfse.CodCidadeIBGEIncidenciaISSQN;
            }
            else
            {
                servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            }

            // The same incidence rule applies to MunicipioIncidencia for every issuer, and the
            // element is always written.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D"
                ? nfse.Emi_Cod_MunicipioIBGE
                : nfse.CodCidadeIBGEIncidenciaISSQN;

            servico.MunicipioIncidenciaSpecified = true;

            // IssRetido is 1 when any positive amount is retained and 2 otherwise, including zero.
            servico.IssRetido = nfse.ISSQN_Retido > decimal.Zero ? Convert.ToSByte(1) : Convert.ToSByte(2);

            servico.Valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            servico.Valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));

            servico.Valores.ValorIssSpecified = true;
            servico.Valores.AliquotaSpecified = true;

            // When incidence is "D" the rate is left out, except for the Guarapuava code, code
            // 4316402 and Simples Nacional optants (OptanteSimplesNacional 1).
            if (nfse.IncidenciaISSQN.ToUpper() == "D"
                && nfse.Emi_Cod_MunicipioIBGE != 4118501
                && nfse.Emi_Cod_MunicipioIBGE != 4316402)
            {
                servico.Valores.AliquotaSpecified = false;

                // Regra para o Simples Nacional
                if (infDps.OptanteSimplesNacional == 1)
                    servico.Valores.AliquotaSpecified = true;
            }

            if (nfse.Emi_Cod_MunicipioIBGE == 4118501) // Código Cidade Guarapuava - Operação de dedução
            {
                // The unconditional discount is deducted from the service value instead of being
                // sent separately; for example 100.00 − 10.00 sends ValorServicos 90.00.
                servico.Valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", (servico.Valores.ValorServicos - nfse.Desconto_Incondicional)));

                servico.Valores.DescontoIncondicionadoSpecified = false;
                servico.Valores.DescontoCondicionadoSpecified = false;
            }
            else
            {
                servico.Valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
                servico.Valores.DescontoIncondicionadoSpecified = servico.Valores.DescontoIncondicionado > 0;

                // The conditional discount is always zero, so its Specified flag always ends up
                // false.
                servico.Valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
                servico.Valores.DescontoCondicionadoSpecified = servico.Valores.DescontoCondicionado > 0;
            }

            // Código de Serviço conforme Lista de Serviços LC 116/03                 
            if (!nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formado inválido. Exemplo: 00.00");

            var ItemListaServico = string.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));

            if (!Enum.IsDefined(typeof(Serializacao.servico_nfse.tsItemListaServico), ItemListaServico))
                throw new System.Exception("Lista de serviço inválida!");

            servico.ItemListaServico = (Serializacao.servico_nfse.tsItemListaServico)Enum.Parse(typeof(Serializacao.servico_nfse.tsItemListaServico), ItemListaServico);

            int CodigoCnae = 0;

            // The CNAE is sent only when it parses to a positive integer; otherwise it is left
            // out.
            if (int.TryParse(nfse.Emi_CNAE, out CodigoCnae))
            {
                if (CodigoCnae > 0)
                {
                    servico.CodigoCnae = CodigoCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            // When no municipal taxation code is given, the element keeps its default value.
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // The free-text description is produced by the shared helper from the whole nfse
            // record.
            servico.Discriminacao = Jalritor.NFS_e.UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // The operation nature is required, yet a non-numeric value does not fail; it falls
            // back to exigibility 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int Exigibilidade = 1;
            Exigibilidade = int.TryParse(nfse.Emi_NaturezaOperacao, out Exigibilidade) ? Exigibilidade : 1;

            servico.ExigibilidadeISS = Convert.ToSByte(Exigibilidade);

            return servico;
        }
        /// <summary>
        /// Atualiza conteúdo do Prestador na _1_U_tcDeclaracaoPrestacaoServico
        /// </summary>
        /// <param name="infDps"></param>
        /// <param name="nfse"></param>
        /// <returns>Elemento 'Prestador' da U_tcDeclaracaoPrestacaoServico</returns>
        private Serializacao.servico_nfse.tcIdentificacaoPrestador Gerar_Prestador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            // The provider repeats the same issuer CNPJ and municipal registration used in the lot
            // header.
            var prestador = infDps.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();

            var cpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpj.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            prestador.CpfCnpj = cpfCnpj;

            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }
        /// <summary>
        /// Atualiza conteúdo do Tomador na _1_U_tcDeclaracaoPrestacaoServico
        /// </summary>
        /// <param name="infDps"></param>
        /// <param name="nfse"></param>
        /// <returns>Elemento 'Tomador' da U_tcDeclaracaoPrestacaoServico</returns>
        private Serializacao.servico_nfse.tcDadosTomador Gerar_Tomador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var tomador = infDps.Tomador = new Serializacao.servico_nfse.tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                // The taker is identified only when a document is present. More than 11 characters
                // is tagged Cnpj, otherwise Cpf; for example 14 digits gives Cnpj and 11 gives
                // Cpf.
                tomador.IdentificacaoTomador = new Serializacao.servico_nfse.tcIdentificacaoTomador()
                    {
                        CpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj()
                        {
                            ItemElementName = (nfse.Cli_CPF_CNPJ.Count() > 11 ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf),
                            Item = nfse.Cli_CPF_CNPJ
                        }
                    };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            var tomadorEndereco = tomador.Endereco = new Serializacao.servico_nfse.tcEndereco();
            tomadorEndereco.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) tomadorEndereco.Numero = nfse.Cli_Numero; else tomadorEndereco.Numero = "1";
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) tomadorEndereco.Complemento = nfse.Cli_Complemento;
            tomadorEndereco.Bairro = nfse.Cli_Bairro;
            tomadorEndereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            tomadorEndereco.CodigoMunicipioSpecified = true;

            // Enum.IsDefined with a string is case-sensitive, so Cli_Estado must match a tsUf
            // member name exactly.
            if (!Enum.IsDefined(typeof(Serializacao.servico_nfse.tsUf), nfse.Cli_Estado))
                throw new System.Exception("Estado do cliente inválido!");

            tomadorEndereco.Uf = (Serializacao.servico_nfse.tsUf)Enum.Parse(typeof(Serializacao.servico_nfse.tsUf), nfse.Cli_Estado);
            tomadorEndereco.UfSpecified = true;
            tomadorEndereco.Cep = nfse.Cli_CEP;

            var tomadorContato = new Serializacao.servico_nfse.tcContato();

            // "(54) 3333-4444" becomes "54 33334444"; only parentheses, hyphens and underscores
            // are removed, so spaces stay.
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                tomadorContato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address of a semicolon-separated list is sent; "a@x;b@y" gives
                // "a@x".
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] email_mais_de_uma = nfse.Cli_email.Split(';');
                    tomadorContato.Email = email_mais_de_uma[0];
                }
                else
                {
                    tomadorContato.Email = nfse.Cli_email;
                }
            }

            // Contato is attached even when neither phone nor email was filled.
            tomador.Contato = tomadorContato;

            return tomador;
        }
        /// <summary>
        /// Adds the construction block only when a work code or an ART is present. Otherwise it
        /// returns null and infDps.ConstrucaoCivil is left unset, so no block is serialized.
        /// </summary>
        private Serializacao.servico_nfse.tcDadosConstrucaoCivil Gerar_ConstrucaoCivil(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            if (!String.IsNullOrWhiteSpace(nfse.CodigoObra) || !String.IsNullOrWhiteSpace(nfse.ArtNFSe))
            {
                var construcao = new Serializacao.servico_nfse.tcDadosConstrucaoCivil();

                if (!String.IsNullOrWhiteSpace(nfse.ArtNFSe))
                    construcao.Art = nfse.ArtNFSe;
                if (!String.IsNullOrWhiteSpace(nfse.CodigoObra))
                    construcao.CodigoObra = nfse.CodigoObra;

                return infDps.ConstrucaoCivil = construcao;
            }
            else
                return null;
        }
    }
}
