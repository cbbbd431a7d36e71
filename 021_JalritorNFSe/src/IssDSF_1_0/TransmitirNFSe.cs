/*
 * Turns one CAD_NFSe into a signed batch request holding a single RPS, writes it to disk, sends it
 * and writes the server's reply back onto that same nfse object. Transmitir_NFSe drives the flow:
 * GeraLote validates the note and fills the ReqEnvioLoteRPS tree in a fixed order (header, batch,
 * RPS, items, deductions, then the RPS signature hash). The tree is serialized to a file, its
 * namespace declarations are rewritten, and the Lote element is signed with the certificate before
 * the document is saved and transmitted. ProcessaRetorno copies the batch number, date and error
 * codes from the reply into nfse, and a follow-up status query may run afterwards.
 */
namespace Jalritor.NFS_e.IssDSF_1_0
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Security.Cryptography;
    using System.Security.Cryptography.X509Certificates;
    using System.Text;
    using System.Xml;
    using System.Xml.Serialization;
    using Evvavex.Util;
    using Jalritor.NFS_e.Entidade;
    using Jalritor.NFS_e.IssDSF_1_0.Serializacao.EnvioLoteRPS;
    using Jalritor.NFS_e.UtilNfse;
    using ConversorHelper = Jalritor.NFS_e.ConversorHelper;

    /// <summary>
    /// Classe responsável por transmitir as NFSe conforme padrão utilizado pelo município de São Carlos (ISSDSF) - Versão 1.00.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// Construtor da classe
        /// </summary>
        /// <param name="servicoNfse">Configurações do serviço</param>
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {
        }

        /// <summary>
        /// On return, nfse carries the protocol, receipt date, situation and message taken from the
        /// reply; if the serialized file is not found on disk, nothing is sent and nfse keeps only
        /// the changes GeraLote made.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var loteRpss = this.GeraLote(nfse);

            // The name depends only on the note number and company code, and FileMode.Create
            // truncates an existing file, so resending the same note overwrites its earlier batch
            // file.
            string nome_arquivo = $"nfse_lote_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml";
            string caminhopastalote = path_Arquivos.NFSe_Lote + "\\" + nome_arquivo;

            /*** Serializa o Objeto para Gerar uma string com o XML ***/
            var serializer = new XmlSerializer(typeof(ReqEnvioLoteRPS));
            Stream fs = new FileStream(caminhopastalote, FileMode.Create);
            StreamWriter writer = new StreamWriter(fs, Encoding.UTF8);
            // Serialization writes straight to fs, and the stream is closed before
            // XmlDocument.Load opens the same path again.
            serializer.Serialize(fs, loteRpss);
            fs.Close();

            if (File.Exists(caminhopastalote))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminhopastalote);

                // The XmlSerializer puts xsd and xsi declarations on the root; the xsd one is
                // dropped and the xsi one is swapped for a set that adds the ns1 and tipos
                // prefixes plus xsi:schemaLocation. Both replacements match the exact attribute
                // text the serializer emits, and each InnerXml assignment reparses the whole
                // document.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\" xmlns:tipos=\"http://localhost:8080/WsNFe2/tp\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"http://localhost:8080/WsNFe2/lote http://localhost:8080/WsNFe2/xsd/ReqEnvioLoteRPS.xsd\"");
                /***  Tratar &lt;br/&gt; para não ignorar este tipo de caracter \***/
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // Only the Lote element is signed, and its reference is found through the Id
                // attribute, which GeraLote sets to "L" plus the trimmed batch number.
                List<string> listaTagEnvio = new List<string>() { "Lote" };
                var assinarOBJ = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Chama o metodo para assinar os xmls passando a tag a ser assinada 
                xmlDoc = assinarOBJ.Assinar(xmlDoc, listaTagEnvio, "Id");

                /*** Salva o arquivo ***/
                xmlDoc.Save(caminhopastalote);

                var transmissao = new Transmissao(this._servicoNfse, certificado);
                // The signed document is sent as an XmlDocument, and the raw reply text comes back
                // for parsing.
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xmlDoc);

                this.ProcessaRetorno(xmlRetorno, nfse, certificado);

                // The batch status query is skipped when the reply left the note in Inconformidade
                // or a verification code is already set, so a 203 reply (Aguardando) still
                // triggers it.
                if ((nfse.Situacao != TipoSituacaoNFSe.Inconformidade) && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // The reply is cleaned before parsing, and LoadXml throws if the result is still not
            // well-formed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xml = new XmlDocument();
            xml.LoadXml(xmlRetorno);

            // Tags are matched by name anywhere in the reply, and only the first NumeroLote or
            // DataEnvioLote found is used.
            if (xml.GetElementsByTagName("NumeroLote").Count > 0)
                nfse.NumeroProtocolo = xml.GetElementsByTagName("NumeroLote")[0].InnerText;

            if (xml.GetElementsByTagName("DataEnvioLote").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xml.GetElementsByTagName("DataEnvioLote")[0].InnerText);

            // The note starts as a success, and the presence of any Codigo element turns it into
            // Inconformidade.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            if (xml.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigo = string.Empty;
                string mensagem = string.Empty;
                // Codigo and Descricao elements are paired by position. Messages are appended to
                // whatever SituacaoInfo already held, with a newline before every message after
                // the first.
                for (int i = 0, j = xml.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    codigo = xml.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xml.GetElementsByTagName("Descricao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += $"Erro:{codigo} | Mensagem:{mensagem}";

                    // A 218 code replaces the message text, restores success and queries the note
                    // by RPS inside the loop. Codes after it append to the new text, and nothing
                    // in the loop sets Inconformidade again.
                    if (codigo.Equals("218")) // RPS já enviado
                    {
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }
                // Only the last code read by the loop is tested. For codes 100 then 203 the note
                // becomes Aguardando; for 203 then 100 it keeps the situation the loop left.
                if (codigo.Equals("203"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = $"RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
            }
            else
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
        }

        /// <summary>
        /// The steps must run in this order: each one writes into the object returned by the step
        /// before it. GeraAssinatura must come last because it reads TipoRecolhimento from the RPS
        /// and sums the item totals.
        /// </summary>
        private ReqEnvioLoteRPS GeraLote(CAD_NFSe nfse)
        {
            // Validation throws NFSeCustomException before any part of the request is built.
            ValidaNota(nfse);

            var criLoteRps = new ReqEnvioLoteRPS();
            this.GeraCabecalho(criLoteRps, nfse);
            var loteRps = this.GeraLote(criLoteRps, nfse);
            var listaRps = this.GeraListaRps(loteRps, nfse);
            this.GeraListaItens(listaRps, nfse);
            this.GeraDeducoes(listaRps, nfse);
            this.GeraAssinatura(listaRps, nfse);

            return criLoteRps;
        }

        /// <summary>
        /// Checks run in order and the first failing one throws. The incidence municipality's TOM
        /// code is required only when IncidenciaISSQN is "F".
        /// </summary>
        private void ValidaNota(CAD_NFSe nfse)
        {
            if (nfse.SerieRPS.ToUpper() != "NF")
                throw new NFSeCustomException("Série da NFSe diferente de [NF]. Para emitir a NFSe será necessário cadastrar a série [NF].");

            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            if (string.IsNullOrEmpty(nfse.Emi_CodigoTOM))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o código TOM no cadastro cidade da empresa emissora da NFSe.");

            if (string.IsNullOrEmpty(nfse.Cli_CodigoTOM))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o código TOM no cadastro cidade do cliente.");

            if (nfse.IncidenciaISSQN.ToUpper() == "F" && string.IsNullOrEmpty(nfse.CodigoTOMMunicipioIncidenciaISSQN))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o código TOM no cadastro cidade de incidência do serviço.");
        }

        /// <summary>
        /// Gera o cabeçalho do lote RPS.
        /// </summary>
        /// <param name="envioLoteRPS">Objeto ReqEnvioLoteRPS</param>
        /// <param name="nfse">Objeto CAD_NFSe</param>
        private void GeraCabecalho(ReqEnvioLoteRPS envioLoteRPS, CAD_NFSe nfse)
        {
            // The header is created and attached to the request in one step, so later steps can
            // reach it through envioLoteRPS.Cabecalho.
            var cabecalho = envioLoteRPS.Cabecalho = new ReqEnvioLoteRPSCabecalho();
            // Convert.ToUInt16 throws FormatException for non-numeric text and OverflowException
            // for codes above 65535.
            cabecalho.CodCidade = Convert.ToUInt16(nfse.Emi_CodigoTOM); // Cod. do municipio TOM
            cabecalho.CPFCNPJRemetente = nfse.Emi_CPF_CNPJ;
            cabecalho.RazaoSocialRemetente = nfse.Emi_RazaoSocial;
            cabecalho.transacao = true;
            // Each batch holds a single RPS, so the period starts and ends on the emission date
            // and the count is "1".
            cabecalho.dtInicio = nfse.DataEmissao;
            cabecalho.dtFim = nfse.DataEmissao;
            cabecalho.QtdRPS = "1";
            // Math.Round uses banker's rounding by default, so 10.125 becomes 10.12 and 10.135
            // becomes 10.14.
            cabecalho.ValorTotalServicos = Math.Round(nfse.Valor_Total_Liquido, 2);
            cabecalho.ValorTotalDeducoes = Math.Round(nfse.Outras_Deducoes, 2);
        }

        /// <summary>
        /// Gera o Lote RPS.
        /// </summary>
        /// <param name="enviarLoteRps">Objeto ReqEnvioLoteRPS</param>
        /// <param name="nfse">Objeto CAD_NFSe</param>
        /// <returns>Objeto tpLote</returns>
        private tpLote GeraLote(ReqEnvioLoteRPS enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.Lote = new tpLote();

            // Keeps the first two characters and everything from index 8 onward: "120000000345"
            // becomes "12" + "0345" = "120345". A value shorter than 8 characters throws
            // ArgumentOutOfRangeException. The trimmed value is written back into nfse, so a
            // second call would trim it again.
            string nLote = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);
            nfse.NumeroLote = nLote.ToString();
            enviarLoteRps.Lote.Id = string.Format("L{0}", nLote);

            return enviarLoteRps.Lote;
        }

        /// <summary>
        /// Gera a lista de RPS.
        /// </summary>
        /// <param name="loteRps">Objeto tpLote</param>
        /// <param name="nfse">Objeto CAD_NFSe</param>
        /// <returns>Objeto tpRPS</returns>
        private tpRPS GeraListaRps(tpLote loteRps, CAD_NFSe nfse)
        {
            // The same integer RPS number feeds the Id ("R" + number) and the NumeroRPS field.
            int NumeroRPS = ConversorHelper.Int(nfse.NumeroRPS);

            loteRps.RPS = new tpRPS[1];
            var rps = new tpRPS();
            loteRps.RPS[0] = rps;
            rps.Id = string.Format("R{0}", NumeroRPS.ToString());
            // Hyphens are removed and the value is left-padded to 9 digits, so "1234-5" becomes
            // "000012345". The signature pads the same value to 11 digits instead.
            rps.InscricaoMunicipalPrestador = nfse.Emi_Inscricao_Municipal.Replace("-", "").PadLeft(9, '0');
            rps.RazaoSocialPrestador = TextoHelper.Substring(nfse.Emi_RazaoSocial, 0, 120);
            rps.NumeroRPS = NumeroRPS;
            rps.DataEmissaoRPS = nfse.DataEmissao;
            rps.SituacaoRPS = tpSituacaoRPS.N;
            rps.SeriePrestacao = 99; // Série RPS pode estar setando para 98 antes do NF-e por isso o fixo

            // The client's municipal registration is sent only when the client is in the issuer's
            // IBGE municipality; otherwise nine zeros are sent.
            if (nfse.Cli_Cod_Municipio == nfse.Emi_Cod_MunicipioIBGE)
                rps.InscricaoMunicipalTomador = nfse.Cli_Inscricao_Municipal.PadLeft(9, '0');
            else
                rps.InscricaoMunicipalTomador = "000000000";

            rps.CPFCNPJTomador = nfse.Cli_CPF_CNPJ;
            rps.RazaoSocialTomador = TextoHelper.Substring(nfse.Cli_RazaoSocial, 0, 120);
            rps.TipoLogradouroTomador = "-";
            rps.LogradouroTomador = TextoHelper.Substring(nfse.Cli_Logradouro, 0, 50);
            rps.NumeroEnderecoTomador = nfse.Cli_Numero;
            rps.ComplementoEnderecoTomador = TextoHelper.Substring(nfse.Cli_Complemento, 0, 30);
            rps.TipoBairroTomador = "-";
            rps.BairroTomador = TextoHelper.Substring(nfse.Cli_Bairro, 0, 30);
            rps.CidadeTomador = Convert.ToUInt16(nfse.Cli_CodigoTOM);
            rps.CidadeTomadorDescricao = TextoHelper.Substring(nfse.Cli_Municipio, 0, 50);
            rps.CEPTomador = ConversorHelper.Int(nfse.Cli_CEP);

            if (!string.IsNullOrEmpty(nfse.Cli_email) && nfse.Cli_email.Contains(";"))      // Coloca somente o primeiro email. No caso isso ocorre quando em arquivo de remesa de cobrança ( bancaria, recorrente ou autodebito )
            {
                var emails = nfse.Cli_email.Split(';');
                rps.EmailTomador = emails[0];
            }
            else
                rps.EmailTomador = nfse.Cli_email;

            // The activity code is padded to 9 digits here but to 10 digits in the signature
            // string.
            rps.CodigoAtividade = nfse.Cod_TributacaoMunicipio.PadLeft(9, '0');
            rps.AliquotaAtividade = nfse.AliquotaISS;

            // R is used only when ISS is withheld and incidence is "D"; every other case uses A.
            // GeraAssinatura turns this into its S/N flag.
            if (nfse.ISSQN_Retido > 0)
            {
                if (nfse.IncidenciaISSQN.ToUpper() == "D")
                    rps.TipoRecolhimento = tpTipoRecolhimento.R;
                else
                    rps.TipoRecolhimento = tpTipoRecolhimento.A;
            }
            else
                rps.TipoRecolhimento = tpTipoRecolhimento.A;

            // Incidence "D" uses the issuer's municipality. Any other value uses the incidence
            // municipality, whose TOM code ValidaNota checks only for "F". The description is cut
            // to 30 characters.
            rps.MunicipioPrestacao = nfse.IncidenciaISSQN.ToUpper() == "D" ? Convert.ToUInt16(nfse.Emi_CodigoTOM) : Convert.ToUInt16(nfse.CodigoTOMMunicipioIncidenciaISSQN);
            rps.MunicipioPrestacaoDescricao = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Municipio : $"{nfse.MunicipioIncidenciaISSQN} - {nfse.EstadoIncidenciaISSQN}";
            rps.MunicipioPrestacaoDescricao = TextoHelper.Substring(rps.MunicipioPrestacaoDescricao, 0, 30);

            // Operation A means no deductions with ISS above zero, C means no deductions with zero
            // ISS, and B means deductions above zero. Negative deductions, or zero deductions with
            // negative ISS, leave Operacao at its default.
            if (nfse.Outras_Deducoes == 0 && nfse.ISSQN > 0)
                rps.Operacao = tpOperacao.A;
            else if (nfse.Outras_Deducoes == 0 && nfse.ISSQN == 0)
                rps.Operacao = tpOperacao.C;
            else if (nfse.Outras_Deducoes > 0)
                rps.Operacao = tpOperacao.B;

            // The signature repeats the same enum conversion, so both fields always carry the same
            // tributação code.
            rps.Tributacao = ((tpTributacao)EnumHelper.RetornaEnum<tpTributacao>(nfse.Emi_NaturezaOperacao));

            rps.AliquotaPIS = nfse.AliquotaPIS;
            rps.ValorPIS = Math.Round(nfse.PIS, 2);
            rps.AliquotaCOFINS = nfse.AliquotaCofins;
            rps.ValorCOFINS = Math.Round(nfse.Cofins, 2);
            rps.AliquotaINSS = nfse.AliquotaINSS;
            rps.ValorINSS = Math.Round(nfse.INSS, 2);
            rps.AliquotaIR = nfse.AliquotaIRRF;
            rps.ValorIR = Math.Round(nfse.IRRF, 2);
            rps.AliquotaCSLL = nfse.AliquotaCSLL;
            rps.ValorCSLL = Math.Round(nfse.CSLL, 2);
            rps.DescricaoRPS = nfse.MensagemAdicional;
            // Phone numbers for both the provider and the client are sent as fixed zero strings.
            rps.DDDPrestador = "000";
            rps.TelefonePrestador = "00000000";
            rps.DDDTomador = "000";
            rps.TelefoneTomador = "00000000";
            return rps;
        }

        /// <summary>
        /// Gera a lista de itens da nota.
        /// </summary>
        /// <param name="rps">Obejto tpRPS</param>
        /// <param name="nfse">Objeto CAD_NFSe</param>
        private void GeraListaItens(tpRPS rps, CAD_NFSe nfse)
        {
            // The array is sized to the item count and filled in the order ItensNota enumerates.
            var itens = rps.Itens = new tpItens[nfse.ItensNota.Count()];
            int i = 0;
            foreach (var item in nfse.ItensNota)
            {
                var itensNFSe = new tpItens();
                itensNFSe.DiscriminacaoServico = TextoHelper.Substring(item.DescricaoItem, 0, 200);
                itensNFSe.Quantidade = item.Quantidade;

                // valorTotalItem is the item's share of the gross sum, not an amount: items worth
                // 30 and 70 get shares 0.3 and 0.7. If every item has zero gross value, the
                // decimal division throws DivideByZeroException.
                decimal valorTotalItem = item.ValorUnitario * item.Quantidade / nfse.ItensNota.Sum(x => x.ValorUnitario * x.Quantidade);

                // The item's discount plus its share of each withheld tax total. The share of
                // ISSQN_Retido is added below only when ISSQN is above zero.
                decimal valors = (item.ValorDesconto) + (valorTotalItem * nfse.PIS) + (valorTotalItem * nfse.Cofins) + (valorTotalItem * nfse.INSS) + (valorTotalItem * nfse.IRRF) + (valorTotalItem * nfse.CSLL);

                if (nfse.ISSQN > 0)
                {
                    valors = (valors + (valorTotalItem * nfse.ISSQN_Retido));

                    itensNFSe.Tributavel = tpItemTributavel.S;
                }
                else
                    itensNFSe.Tributavel = tpItemTributavel.N;

                // With unit 10, quantity 3 and valors 1, the unit price becomes 10 − 0.3333 =
                // 9.6667. The total 29.0001 is then floored to the cent, giving 29.00, so item
                // totals never round upward.
                itensNFSe.ValorUnitario = Math.Round((item.ValorUnitario - (valors / item.Quantidade)), 4);
                itensNFSe.ValorTotal = Math.Floor(itensNFSe.Quantidade * itensNFSe.ValorUnitario * 100) / 100;

                itens[i] = itensNFSe;
                i = i + 1;
            }
            rps.Itens = itens;
        }

        /// <summary>
        /// Gera as deduções do lote RPS.
        /// </summary>
        /// <param name="rps">Objeto tpRPS</param>
        /// <param name="nfse">Objeto CAD_NFSe</param>
        private void GeraDeducoes(tpRPS rps, CAD_NFSe nfse)
        {
            // At most one deduction entry is produced, by value. With zero or negative deductions,
            // Deducoes is left unset.
            if (nfse.Outras_Deducoes > 0)
            {
                var deducoes = rps.Deducoes = new tpDeducoes[1];
                var deducoesNFSe = new tpDeducoes();
                deducoesNFSe.DeducaoPor = tpDeducaoPor.Valor;
                deducoesNFSe.TipoDeducao = tpTipoDeducao.DespesascomMercadorias;
                deducoesNFSe.PercentualDeduzir = 0;
                deducoesNFSe.ValorDeduzir = Math.Round(nfse.Outras_Deducoes, 2);

                deducoes[0] = deducoesNFSe;
            }
        }

        /// <summary>
        /// Gera a assinatura do lote RPS.
        /// </summary>
        /// <param name="rps">Objeto tpRPS </param>
        /// <param name="nfse">Objeto CAD_NFSe</param>
        private void GeraAssinatura(tpRPS rps, CAD_NFSe nfse)
        {
            string recolhimento;

            // Recolhimento A gives the flag N, and R gives S.
            if (rps.TipoRecolhimento == tpTipoRecolhimento.A)
                recolhimento = "N";
            else
                recolhimento = "S";

            //2*.~Valor Total dos serviços – 15 caracteres com decimais.
            string strValorSevicos = decimal.Parse(string.Format("{0:0.00}", rps.Itens.Sum(x => x.ValorTotal))).ToString().Replace(",", "").PadLeft(15, '0');

            //3*.~Valor Total das deduções – 15 caracteres com decimais; 
            string strValorOutrasDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes)).ToString().Replace(",", "").PadLeft(15, '0');

            // A fixed-width string: 11-digit registration, "NF" padded to 5 characters, 12-digit
            // RPS number, yyyyMMdd date, tributação name plus a space, "N" matching the RPS
            // situation, the recolhimento flag, two 15-character amounts, a 10-digit activity code
            // and a 14-character client document.
            string assinatura =
                        nfse.Emi_Inscricao_Municipal.Replace("-", "").PadLeft(11, '0') +
                        "NF   " +
                        nfse.NumeroRPS.PadLeft(12, '0') +
                        nfse.DataEmissao.ToString("yyyyMMdd") +
                        ((tpTributacao)EnumHelper.RetornaEnum<tpTributacao>(nfse.Emi_NaturezaOperacao)).ToString() + " " +
                        "N" +
                        recolhimento +
                        strValorSevicos +
                        strValorOutrasDeducoes +
                        nfse.Cod_TributacaoMunicipio.PadLeft(10, '0') +
                        nfse.Cli_CPF_CNPJ.PadLeft(14, '0');

            //4* Sequência Alfabética (SHA1). O campo Assinatura deve ser enviado em minusculo.
            SHA1 sha = new SHA1CryptoServiceProvider();
            // ASCII encoding turns every non-ASCII character into '?' before hashing.
            var value = Encoding.ASCII.GetBytes(assinatura);
            var hash = sha.ComputeHash(value);

            // Each of the 20 hash bytes becomes two lowercase hex digits, giving a 40-character
            // string.
            string assinaturaSha1 = string.Concat(hash.Select(b => b.ToString("x2")));

            rps.Assinatura = assinaturaSha1;
        }
    }
}
