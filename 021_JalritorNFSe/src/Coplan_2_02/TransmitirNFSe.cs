/*
 * Builds a synchronous RPS batch for a service invoice from a CAD_NFSe, writes it to disk as XML,
 * adjusts and signs it, sends it through Transmissao and writes the server's answer back into the
 * same nfse object. Transmitir_NFSe drives the flow. GeraLoteSincrono creates the batch envelope
 * and the single declaration, and Gerar_Servico, Gerar_Prestador and Gerar_Tomador each fill their
 * part of that shared declaration. ProcessaRetorno sets Situacao, SituacaoInfo, protocol and
 * receipt date, and may start a ConsultaNFSe query. AjustaCodigoListaServico removes dots from the
 * service-list code before signing and puts them back in the response before deserializing.
 */
using Evvavex.Cryptography;
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.NFS_e.Coplan_2_02.Serializacao.servico_nfse;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Coplan_2_02
{
    /// <summary>
    /// Sending logic specific to this provider's 2.02 schema; the service configuration reaches the
    /// base class and is read back as _servicoNfse when the Transmissao is created.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { }

        /// <summary>
        /// The lot file is named from the invoice and company numbers, so NumeroNota 15 with
        /// CodEmpresas 3 becomes nfse_lote_15_3.xml in the NFSe_Lote folder; FileMode.Create
        /// overwrites any earlier file with that name.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Envia RPS
            var enviarLoteRpsEnvio = GeraLoteSincrono(nfse);

            string arqNome = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string _TempPath = path_Arquivos.NFSe_Lote + "\\" + arqNome;

            XmlSerializer xmlRemessa = new XmlSerializer(typeof(EnviarLoteRpsSincronoEnvio));
            Stream fsRemessa = new FileStream(_TempPath, FileMode.Create);
            StreamWriter swRemessa = new StreamWriter(fsRemessa, Encoding.UTF8);

            xmlRemessa.Serialize(fsRemessa, enviarLoteRpsEnvio);

            // Closing the stream flushes the serialized XML so that the Load below reads the
            // complete document.
            fsRemessa.Close();

            if (File.Exists(_TempPath))
            {
                var xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(_TempPath);
                // Removes the xsd/xsi namespace declarations emitted by XmlSerializer; the text
                // must appear in exactly this order and spacing to be removed, and assigning
                // InnerXml reparses the whole document.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[0].ChildNodes);

                // Dots are removed before signing because the signature covers the element
                // contents, and changing ItemListaServico afterwards would break it.
                AjustaCodigoListaServico(xmlDoc, FormatoCodigoServico.RetiraPonto);

                // Elements whose Id attribute is referenced by the signature; these Ids are the
                // "rps" plus number and "L" plus lot values built in Gerar_Lista_tcRps and
                // Gerar_tcLoteRpsSincrono.
                List<string> tags = new List<string>()
                {
                    "InfDeclaracaoPrestacaoServico",
                    "LoteRps"
                };
                var assinaXML = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = assinaXML.Assinar(xmlDoc, tags, "Id");
                // Overwrites the unsigned file so that the copy on disk matches the signed
                // document that is sent.
                xmlDoc.Save(_TempPath);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissao.EnviarLoteRpsEnvio(xmlDoc);

                // ProcessaRetorno changes nfse in place, and the check below reads the state it
                // leaves behind.
                ProcessaRetorno(retorno, nfse, certificado);

                // A lot query runs only when the response held no error, or was turned into
                // Aguardando or success by E92/E10, and no verification code has been filled in
                // yet.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    var cNfse = new ConsultaNFSe();
                    cNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
            #endregion
        }

        /// <summary>
        /// Direction for AjustaCodigoListaServico: remove the dot before sending, or insert it
        /// after the first two digits when reading a response.
        /// </summary>
        private enum FormatoCodigoServico
        {
            RetiraPonto = 1,
            ColocaPonto = 2
        }

        /// <summary>
        /// Rewrites every ItemListaServico inside each Servico element. With RetiraPonto, "14.01"
        /// becomes "1401". With ColocaPonto, "1401" becomes "14.01" from the first two and next two
        /// characters; any text after the fourth character is dropped, and text shorter than four
        /// characters makes Substring throw.
        /// </summary>
        void AjustaCodigoListaServico(XmlDocument xmlDoc, FormatoCodigoServico formato)
        {
            /// Acerta o código de serviço para quando o RIBON coloca o ponto, como Coplan não aceita.
            var elements = xmlDoc.GetElementsByTagName("Servico");
            foreach (XmlNode car in elements)
            {
                if (car["ItemListaServico"] != null)
                {
                    if (formato == FormatoCodigoServico.RetiraPonto)
                        car["ItemListaServico"].InnerXml = car["ItemListaServico"].InnerXml.Replace(".", "");
                    else
                        car["ItemListaServico"].InnerXml = string.Format(car["ItemListaServico"].InnerXml.Substring(0, 2) + "{0}" + car["ItemListaServico"].InnerXml.Substring(2, 2), ".");
                }
            }
        }

        /// <summary>
        /// Turns the raw response string into status fields on nfse. It starts from success, lets
        /// error lists downgrade that to Inconformidade, and then special codes and an embedded
        /// InfNfse may override the result or trigger a ConsultaNFSe query.
        /// </summary>
        void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Restores the dotted code so the response text matches the dotted form that the
            // tsItemListaServico values take in XML, which Transmitir_NFSe stripped before
            // sending.
            AjustaCodigoListaServico(xmlDoc, FormatoCodigoServico.ColocaPonto);
            var retorno = XmlHelper.Deserialize<EnviarLoteRpsSincronoResposta>(xmlDoc);
            if (!string.IsNullOrWhiteSpace(retorno.Protocolo)) nfse.NumeroProtocolo = retorno.Protocolo;
            // A receipt date that converts to DateTime.MinValue counts as absent and leaves the
            // stored date untouched.
            if (Convert.ToDateTime(retorno.DataRecebimento) != DateTime.MinValue) nfse.DataRecebimento = Convert.ToDateTime(retorno.DataRecebimento);

            // Success is the default; each error branch below can only change it after this point.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            string CodErroRetorno = string.Empty;

            #region Erros ao retorna Envio RPS
            // Each message is added to SituacaoInfo on its own line, and CodErroRetorno keeps only
            // the last code, so for messages E92 then E10 it ends as "E10".
            if (retorno.Item.GetType() == typeof(ListaMensagemRetorno))
            {
                ListaMensagemRetorno Erro = new ListaMensagemRetorno();
                Erro = (ListaMensagemRetorno)retorno.Item;

                foreach (var msg in Erro.MensagemRetorno)
                {
                    if (!string.IsNullOrWhiteSpace(nfse.SituacaoInfo)) nfse.SituacaoInfo += System.Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", msg.Codigo, msg.Mensagem, msg.Correcao);
                    CodErroRetorno = msg.Codigo;
                }
                // An empty message list leaves the status at Processado_Com_Sucesso.
                if (Erro.MensagemRetorno.Count() > 0) nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            }
            // The lot-level message list has no Correcao field, so only code and message are
            // recorded.
            if (retorno.Item.GetType() == typeof(ListaMensagemRetornoLote))
            {
                ListaMensagemRetornoLote Erro = new ListaMensagemRetornoLote();
                Erro = (ListaMensagemRetornoLote)retorno.Item;

                foreach (var msg in Erro.MensagemRetorno)
                {
                    if (!string.IsNullOrWhiteSpace(nfse.SituacaoInfo)) nfse.SituacaoInfo += System.Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1}", msg.Codigo, msg.Mensagem);
                    CodErroRetorno = msg.Codigo;
                }
                if (Erro.MensagemRetorno.Count() > 0) nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            }
            #endregion

            // E92 replaces both the Inconformidade status and every message collected above with a
            // waiting state, but only when E92 is the last code in the list.
            if (CodErroRetorno.Equals("E92"))
            {
                // Aqui se indica que o RPS foi processado, mas a NFSe ainda não foi gerada.
                nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
            }

            // E10 and E010 are also treated as success; the RPS query here does not replace the
            // later lot query in Transmitir_NFSe, which can still run if no verification code was
            // returned.
            if (CodErroRetorno.Equals("E10") || CodErroRetorno.Equals("E010"))
            {
                nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                var cNfse = new ConsultaNFSe();
                cNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }

            // This check runs independently of the codes above, so an E10 response that also
            // contains InfNfse leads to two RPS queries.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                // As vezes o RPS é processado com sucesso e já retorna o XML da NFSe
                // Neste caso é feito uma consulta no buffer.
                var cNfse = new ConsultaNFSe();
                cNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// Builds the asynchronous EnviarLoteRpsEnvio envelope with the same steps as
        /// GeraLoteSincrono; only the envelope type differs.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            var enviarLoteRps = new EnviarLoteRpsEnvio();

            var tcLoteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            var tcInfDeclaracaoPrestacaoServico = Gerar_Lista_tcRps(tcLoteRps, nfse);

            // Gera os dados do serviço
            this.Gerar_Servico(tcInfDeclaracaoPrestacaoServico, nfse);
            // Gera os dados do prestador
            this.Gerar_Prestador(tcInfDeclaracaoPrestacaoServico, nfse);
            // Gera os dados do tomador
            this.Gerar_Tomador(tcInfDeclaracaoPrestacaoServico, nfse);

            return enviarLoteRps;
        }

        /// <summary>
        /// Gerar_Lista_tcRps must run before the three fillers because it creates the declaration
        /// object they write into.
        /// </summary>
        private EnviarLoteRpsSincronoEnvio GeraLoteSincrono(CAD_NFSe nfse)
        {
            var enviarLoteRps = new EnviarLoteRpsSincronoEnvio();

            var tcLoteRps = Gerar_tcLoteRpsSincrono(enviarLoteRps, nfse);
            var tcInfDeclaracaoPrestacaoServico = Gerar_Lista_tcRps(tcLoteRps, nfse);

            // Gera os dados do serviço
            this.Gerar_Servico(tcInfDeclaracaoPrestacaoServico, nfse);
            // Gera os dados do prestador
            this.Gerar_Prestador(tcInfDeclaracaoPrestacaoServico, nfse);
            // Gera os dados do tomador
            this.Gerar_Tomador(tcInfDeclaracaoPrestacaoServico, nfse);

            return enviarLoteRps;
        }

        /// <summary>
        /// Fills the batch header: Id "L" plus the lot number (lot 57 gives "L57"), schema version
        /// 2.02, and QuantidadeRps 1 to match the single-entry ListaRps. The emitter document is
        /// always tagged as Cnpj.
        /// </summary>
        private tcLoteRps Gerar_tcLoteRpsSincrono(EnviarLoteRpsSincronoEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            var numlote = nfse.NumeroLote;
            nfse.NumeroLote = numlote.ToString();

            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numlote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numlote.ToString();
            enviarLoteRps.LoteRps.versao = "2.02";

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = tcCpfCnpj;

            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Same header as Gerar_tcLoteRpsSincrono, written into the asynchronous envelope type.
        /// </summary>
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            var numlote = nfse.NumeroLote;
            nfse.NumeroLote = numlote.ToString();

            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numlote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numlote.ToString();
            enviarLoteRps.LoteRps.versao = "2.02";

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = tcCpfCnpj;

            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Creates a one-element ListaRps and its declaration. The RPS number goes through
        /// ConversorHelper.Int, and its integer text is used for the Id ("rps12" for 12) and
        /// Numero, and is written back to nfse.NumeroRPS so all three match.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            int rps_numero = ConversorHelper.Int(nfse.NumeroRPS);
            var ListaRps = loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];

            #region Valido somente para TcDeclaracaoPrestacaoServico
            var tcDeclaracaoPrestacaoServico = new tcDeclaracaoPrestacaoServico();
            ListaRps[0] = tcDeclaracaoPrestacaoServico;

            var infDps = tcDeclaracaoPrestacaoServico.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            infDps.Id = string.Format("rps{0}", rps_numero.ToString());

            var rps = infDps.Rps = new tcInfRps();
            string serie = nfse.SerieRPS;
            int tipo = 1;
            // A TipoRPS that does not parse as an integer falls back to 1; values above 127 make
            // Convert.ToSByte throw OverflowException.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            rps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = rps_numero.ToString(),
                Serie = serie,
                Tipo = Convert.ToSByte(tipo)
            };

            nfse.NumeroRPS = rps_numero.ToString();

            rps.DataEmissao = DateTime.Now;
            // The special tax regime is sent only for codes above zero; zero or an unparsable
            // value leaves the element out.
            infDps.RegimeEspecialTributacaoSpecified = false;
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
            {
                infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
                infDps.RegimeEspecialTributacaoSpecified = true;
            }
            int OptanteSimplesNacional = 2;
            // An empty or non-numeric Simples Nacional flag falls back to 2.
            OptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out OptanteSimplesNacional) ? OptanteSimplesNacional : 2;
            infDps.OptanteSimplesNacional = Convert.ToSByte(OptanteSimplesNacional);

            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            // The tax period is the same DateTime.Now used as the emission date, so both carry the
            // moment the batch was built.
            infDps.Competencia = rps.DataEmissao;

            rps.Status = 1; // RpsStatus.Normal

            #endregion

            return infDps;
        }

        /// <summary>
        /// Fills amounts and tax data. Each amount is formatted to two decimals and parsed back, so
        /// 123.456 becomes 123.46; both steps use the current culture. Optional amounts are sent
        /// only when greater than zero.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var servico = infDps.Servico = new tcDadosServico();

            var valores = servico.Valores = new tcValoresDeclaracaoServico();

            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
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

            // "T" in either case gives responsible party 1 and anything else gives 2, but the
            // field is sent only when ISS is withheld.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = Convert.ToSByte(1);
            }
            else
            {
                servico.ResponsavelRetencao = Convert.ToSByte(2);
            }
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // Incidence "D" uses the emitter's own IBGE municipality; any other value uses the
            // separately stored incidence city.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;

            // IssRetido follows the convention 1 = withheld, 2 = not withheld, driven only by
            // whether ISSQN_Retido is positive.
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            valores.ValorIssSpecified = true;
            valores.AliquotaSpecified = true;
            // For incidence "D" the ISS amount and rate are left out, except that the rate is kept
            // when the emitter is Simples Nacional ("1") and ISS is withheld.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                valores.AliquotaSpecified = false;
                valores.ValorIssSpecified = false;
                if (nfse.Emi_OptanteSimplesNacional == "1" && nfse.ISSQN_Retido > 0) // Caso simples nacional tenha aliquota de ISS indique para que seja retido
                {
                    valores.AliquotaSpecified = true;
                }
            }

            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0;

            // The code must contain a dot; "14.01" becomes "Item1401", which must be a defined
            // tsItemListaServico member or an exception is thrown.
            if (!nfse.Cod_Servico.Contains(".")) throw new NFSeCustomException("Lista de Serv.LC 116/03 no formado inválido. Exemplo: 00.00");
            string itemListaServico = string.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));
            if (!Enum.IsDefined(typeof(tsItemListaServico), itemListaServico)) throw new Exception("Lista de serviço inválida!");
            servico.ItemListaServico = (tsItemListaServico)Enum.Parse(typeof(tsItemListaServico), itemListaServico);

            int valor = 0;
            // CNAE is sent only when it parses to a positive integer.
            if (int.TryParse(nfse.Emi_CNAE, out valor))
            {
                if (valor > 0)
                {
                    servico.CodigoCnae = valor;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // Natureza de operação is required, but a non-numeric value still falls back to
            // exigibilidade 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao)) throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            int ExigibilidadeISS = 1;
            ExigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out ExigibilidadeISS) ? ExigibilidadeISS : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(ExigibilidadeISS);

            return servico;
        }

        /// <summary>
        /// The provider repeats the same CNPJ and municipal registration used in the batch header,
        /// again always tagged as Cnpj.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var prestador = infDps.Prestador = new tcIdentificacaoPrestador();

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;

            prestador.CpfCnpj = tcCpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        /// <summary>
        /// Fills the customer block. Identification is added only when a CPF/CNPJ exists, and more
        /// than 11 characters, counted as stored, selects Cnpj; otherwise Cpf is used.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var tomador = infDps.Tomador = new tcDadosTomador();

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador
                {
                    CpfCnpj = new tcCpfCnpj
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco tcEndereco = tomador.Endereco = new tcEndereco();
            tcEndereco.Endereco = nfse.Cli_Logradouro;

            // A missing street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) tcEndereco.Numero = nfse.Cli_Numero;
            else tcEndereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) tcEndereco.Complemento = nfse.Cli_Complemento;

            tcEndereco.Bairro = nfse.Cli_Bairro;

            tcEndereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            tcEndereco.CodigoMunicipioSpecified = true;

            // The state must match a tsUf member name exactly, such as "SP"; otherwise an
            // exception stops the build.
            if (!Enum.IsDefined(typeof(tsUf), nfse.Cli_Estado)) throw new Exception("Estado do cliente inválido!");
            tcEndereco.Uf = (tsUf)Enum.Parse(typeof(tsUf), nfse.Cli_Estado);
            tcEndereco.UfSpecified = true;

            tcEndereco.Cep = nfse.Cli_CEP;

            var contato = new tcContato();
            // Removes parentheses, hyphens and underscores but keeps spaces, so "(11) 9999-0000"
            // becomes "11 99990000".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone)) contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address in a semicolon-separated list is sent, so "a@x;b@y" sends
                // "a@x".
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] emailSep = nfse.Cli_email.Split(';');
                    contato.Email = emailSep[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }
            // Contato is always attached, even when both phone and e-mail are empty.
            tomador.Contato = contato;

            return tomador;
        }

        #region criado apenas para refatorar objetos que não utilizavam a classe lote.

        /// <summary>
        /// Builds a GerarNfseEnvio carrying one RPS without a batch envelope, filled by the same
        /// service, provider and customer builders.
        /// </summary>
        private GerarNfseEnvio GeraLoteNFSe(CAD_NFSe nfse)
        {
            var GerarNfseEnvios = new GerarNfseEnvio();

            var infDec = Gerar_tcInfDec(GerarNfseEnvios, nfse);

            // Gera os dados do serviço
            this.Gerar_Servico(infDec, nfse);
            // Gera os dados do prestador
            this.Gerar_Prestador(infDec, nfse);
            // Gera os dados do tomador
            this.Gerar_Tomador(infDec, nfse);

            return GerarNfseEnvios;
        }

        /// <summary>
        /// Mirrors Gerar_Lista_tcRps with two differences: the Id prefix is "R" instead of "rps",
        /// and RegimeEspecialTributacao is always assigned but marked as specified only when above
        /// zero.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_tcInfDec(GerarNfseEnvio gerarNfseEnvios, CAD_NFSe nfse)
        {
            int rps_numero = ConversorHelper.Int(nfse.NumeroRPS);
            var Rps = gerarNfseEnvios.Rps = new tcDeclaracaoPrestacaoServico();

            // Alimentando o ID
            var infDec = Rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            infDec.Id = string.Format("R{0}", rps_numero.ToString());

            #region Dados da Declaração de Serviço

            var rpsInfo = infDec.Rps = new tcInfRps();
            int tipo = 1;
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            rpsInfo.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = rps_numero.ToString(),
                Serie = nfse.SerieRPS,
                Tipo = Convert.ToSByte(tipo)
            };

            nfse.NumeroRPS = rps_numero.ToString();

            rpsInfo.DataEmissao = DateTime.Now;
            infDec.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0) infDec.RegimeEspecialTributacaoSpecified = true;
            int OptanteSimplesNacional = 2;
            OptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out OptanteSimplesNacional) ? OptanteSimplesNacional : 2;
            infDec.OptanteSimplesNacional = Convert.ToSByte(OptanteSimplesNacional);
            infDec.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            infDec.Competencia = rpsInfo.DataEmissao;
            rpsInfo.Status = 1; // RpsStatus.Normal
            #endregion

            return infDec;
        }

        #endregion criado apenas para refatorar objetos que não utilizavam a classe lote.

    }
}
