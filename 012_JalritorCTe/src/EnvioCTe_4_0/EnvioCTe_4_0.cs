/*
 * Builds, signs and sends a CT-e, then records the reply. TransmitirCTe checks that the
 * certificate has not expired, resolves the service address and calls GerarCTe. GerarCTe derives
 * the access key, writes it back onto the entity, and fills each layout group, some through its
 * own builders and some through the EnvioCTeOS_4_00 ones. It then adds the QR code, serializes,
 * adjusts and signs. The signed document is saved, compressed into the SOAP envelope, validated
 * and transmitted. The reply goes to ConsultaReciboCTe.ProcessarRetorno with the same entity, so
 * the entity is both the input and the result.
 */
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.Schemas.CTe_4_00.cte_v4_00;
using Jalritor.CT_e.Schemas.CTe_4_00.cteOS_v4_00;
using Jalritor.CT_e.UtilCTe;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using ItemChoiceType = Jalritor.CT_e.Schemas.CTe_4_00.cte_v4_00.ItemChoiceType;

namespace Jalritor.CT_e.EnvioCTe_4_0
{
    /// <summary>
    /// The CT-e (model 57) of layout 4.00: built from the entity, signed, saved, sent to the
    /// synchronous authorisation service and its reply recorded on the entity. The groups it shares
    /// with the CT-e OS are built as EnvioCTeOS_4_00 builds them.
    /// </summary>
    public class EnvioCTe_4_0
    {
        /// <summary>
        /// Decimal places for the cargo value (vCarga).
        /// </summary>
        private int _decimal2casas = 2;
        /// <summary>
        /// Decimal places for cargo quantities (qCarga).
        /// </summary>
        private int _decimal4casas = 4;

        /// <summary>
        /// Generates, signs, saves, wraps and sends the document, then records the result on the
        /// same entity. Any exception is caught and its message stored in Motivo with an "Erro: "
        /// prefix.
        /// </summary>
        public CTe TransmitirCTe(CTe cte, X509Certificate2 certificado)
        {
            try
            {
                // The expiry string is turned by the Date extension into a value compared with
                // local now; an expired certificate throws here, before any key is made, and the
                // catch below reports it.
                if (certificado.GetExpirationDateString().Date() < DateTime.Now)
                {
                    throw new Exception(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
                }

                // The address is resolved before GerarCTe runs, so a failure here leaves the
                // entity without a newly generated access key.
                string enderecoWebService = WebServiceURL_4_00.DefineURLAutorizacao(cte);

                Patch_Arquivos patch = new Patch_Arquivos(cte.Ide_DataHoraEmissao, cte.Path_Salvar);

                // GerarCTe writes the numeric code, check digit and access key onto the entity, so
                // the key used just below to name the saved file is the one computed in this call.
                XmlDocument xmlEnvioCte = GerarCTe(cte, certificado);

                XmlHelper xmlHelper = new XmlHelper();
                // The document is saved with the env_ prefix before it is wrapped or validated, so
                // XmlEnvio is set even when validation or transmission later fails.
                cte.XmlEnvio = xmlHelper.SalvarXML(xmlEnvioCte, cte.Ide_ChaveAcessoCTe, patch.CTe_Envio, Tipo_Prefixo_Arquivo_CTE.env_);

                XmlDocument xmlEnvelope = CriarEnvelope(xmlEnvioCte);

                // Validation runs on the envelope, not on the bare document; a schema error throws
                // and nothing is transmitted.
                ValidarXml_4_00.ValidarXMLEnvio(xmlEnvelope);

                Transmissao transmissao = new Transmissao();
                XmlDocument xmlRetorno = transmissao.TransmitirCTE(xmlEnvelope, certificado, enderecoWebService);

                // The synchronous service answers as the receipt query does (retCTe with protCTe).
                cte.XmlRetConsulta = xmlRetorno.InnerXml;
                new ConsultaReciboCTe().ProcessarRetorno(cte, xmlRetorno);
            }
            catch (Exception ex)
            {
                // Only Motivo is set on failure; fields written by earlier steps, such as the key
                // or XmlEnvio, keep their values.
                cte.Motivo = "Erro: " + ex.Message;
            }

            return cte;
        }

        /// <summary>
        /// The document goes into cteDadosMsg gzip-compressed and Base64-encoded, without its XML
        /// declaration.
        /// </summary>
        private XmlDocument CriarEnvelope(XmlDocument xmlCTe)
        {
            // The envelope template is a static string; when it is null or empty there is nothing
            // to fill, so the call stops.
            if (string.IsNullOrEmpty(SOAP_Envelopes.CTeRecepcaoSincV4))
                throw new Exception("O envelope SOAP do CT-e de envio não foi localizado");

            XmlDocument xmlEnvelope = new XmlDocument();
            xmlEnvelope.LoadXml(SOAP_Envelopes.CTeRecepcaoSincV4);

            // Only the first cteDadosMsg element is filled, so the template must contain one.
            XmlNode env = xmlEnvelope.GetElementsByTagName("cteDadosMsg")[0];
            // A deep copy is used so that removing the declaration does not change the document
            // that was saved and that GerarCTe returned.
            XmlDocument copia = (XmlDocument)xmlCTe.CloneNode(true);
            if (copia.FirstChild is XmlDeclaration)
                copia.RemoveChild(copia.FirstChild);
            // The copy's markup is gzip-compressed, then Base64-encoded, and replaces whatever the
            // template had inside cteDadosMsg.
            env.InnerXml = XmlHelper.ToBase64(XmlHelper.CompressGzip(copia.InnerXml));

            return xmlEnvelope;
        }

        private XmlDocument GerarCTe(CTe entCte, X509Certificate2 certificado)
        {
            TCTe cte = new TCTe();
            TCTeInfCte envio = cte.infCte = new TCTeInfCte();
            cte.versao = "4.00";

            // Without a numeric code, one is made from the issue date (ddMMyy) and the last two
            // digits of the number, and kept on the entity, as for the CT-e OS.
            if (entCte.Ide_CodNumericoChaveAcesso == 0)
            {
                // For number 7 the padding gives "07"; for 1234 only the tail "34" is kept. The
                // six digits of ddMMyy plus these two give the eight digits that cCT and the key
                // expect.
                string strCrypt = entCte.Ide_NumeroCTe.ToString().PadLeft(2, '0');
                strCrypt = strCrypt.Substring(strCrypt.Length - 2);

                entCte.Ide_CodNumericoChaveAcesso =
                    string.Format("{0}{1}", entCte.Ide_DataHoraEmissao.ToString("ddMMyy"), strCrypt).Int();
            }

            // With a two-digit UF code and a one-digit emission type, the base is 43 digits
            // (2+4+14+2+3+9+1+8). GerarChaveCompleta returns the full key and, through out, the
            // digit stored below.
            string chaveBase = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}",
                                             entCte.Ide_CodUFEmitente,
                                             entCte.Ide_DataHoraEmissao.ToString("yyMM"),
                                             entCte.Emit_CNPJ.PadLeft(14, '0'),
                                             entCte.Ide_ModeloDocumento.PadLeft(2, '0'),
                                             entCte.Ide_Serie.ToString().PadLeft(3, '0'),
                                             entCte.Ide_NumeroCTe.ToString().PadLeft(9, '0'),
                                             entCte.Ide_TipoEmissao.ToString(),
                                             entCte.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0'));

            int digitoVerificador;
            string chaveCompleta = CTeHelper.GerarChaveCompleta(chaveBase, out digitoVerificador);

            // The infCte Id is "CTe" followed by the key; the signature at the end of GerarCTe is
            // made over this infCte element.
            envio.Id = string.Format("CTe{0}", chaveCompleta);
            envio.versao = "4.00";

            // Both values must be on the entity before CriarTag_Ide, which sends
            // Ide_DigitoVerificador as cDV, and before the QR code, which is computed from the
            // entity.
            entCte.Ide_DigitoVerificador = digitoVerificador;
            entCte.Ide_ChaveAcessoCTe = chaveCompleta;

            // The groups of the CT-e OS that the CT-e repeats under the same names.
            var os = new EnvioCTeOS_4_00.EnvioCTeOS_4_00();

            envio.ide = CriarTag_Ide(entCte);
            envio.compl = os.CriarTag_TCTeOSInfCteCompl(entCte);
            envio.emit = os.CriarTag_TCTeOSInfCteEmit(entCte);
            envio.rem = CriarTag_Rem(entCte);
            envio.dest = CriarTag_Dest(entCte);
            envio.vPrest = os.CriarTag_TCTeOSInfCteVPrest(entCte);

            // The CT-e OS tax group has a different type, so its ICMS, vTotTrib, infAdFisco and
            // ICMSUFFim are copied into the CT-e type; only these four are carried over.
            TCTeOSInfCteImp impOS = os.CriarTag_TCTeOSInfCteImp(entCte);
            envio.imp = new TCTeInfCteImp
            {
                ICMS = impOS.ICMS,
                vTotTrib = impOS.vTotTrib,
                infAdFisco = impOS.infAdFisco,
                ICMSUFFim = impOS.ICMSUFFim
            };

            // Throws when the cargo has no quantities or no predominant product, or when the modal
            // is not road.
            envio.infCTeNorm = CriarTag_InfCTeNorm(entCte);
            envio.autXML = os.CriarTag_TCTeOSInfCteAutXML(entCte);
            envio.infRespTec = os.CriarTag_TinfRespTec(entCte);

            // The QR code is computed after the key is set on the entity, because it is derived
            // from the entity.
            cte.infCTeSupl = new TCTeOSInfCTeSupl { qrCodCTe = new QRCodeHelper().CalcularValorQRCode(entCte, certificado) };

            XmlDocument cteXML = cte.Serializar<TCTe>("http://www.portalfiscal.inf.br/cte");

            // AjustarXML changes the document in place, and it must run before signing; any change
            // after the signature would no longer match the signed content.
            new XmlHelper().AjustarXML(cteXML);

            // The signature is made over infCte and appended as the last child of the CTe root,
            // after infCTeSupl.
            XmlElement xmlAssinado = AssinarXML.AssinarXmlCte(cteXML, "infCte", certificado);
            cteXML.GetElementsByTagName("CTe")[0].AppendChild(xmlAssinado);

            if (cteXML.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return cteXML;
        }

        /// <summary>
        /// Builds the ide tag as the CT-e OS does: codes become the layout enums by their "Item"
        /// names, over-long nature of operation is cut to 60, and the issue time carries the
        /// configured offset and time zone.
        /// </summary>
        private TCTeInfCteIde CriarTag_Ide(CTe entCte)
        {
            TCTeInfCteIde ide = new TCTeInfCteIde();
            // The UF code maps to a layout enum by name, for example 35 to Item35. IsDefined turns
            // a code with no member into a clear message instead of a parse error.
            var uf = string.Format("Item{0}", entCte.Ide_CodUFEmitente);
            if (!Enum.IsDefined(typeof(TCodUfIBGE), uf))
                throw new Exception("UF do emitente inválido!");
            ide.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), uf);
            ide.cCT = entCte.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0');

            // The CFOP must be exactly four characters long; it is sent unchanged.
            if (entCte.Ide_CFOP.Length != 4)
                throw new Exception("CFOP inválido!");
            ide.CFOP = entCte.Ide_CFOP;

            // The cut is written back onto the entity, so the entity also keeps the shortened
            // text.
            if (entCte.Ide_NaturezaOperacao.Length > 60)
                entCte.Ide_NaturezaOperacao = entCte.Ide_NaturezaOperacao.Substring(0, 60);
            ide.natOp = entCte.Ide_NaturezaOperacao;

            ide.serie = entCte.Ide_Serie.ToString();
            ide.nCT = entCte.Ide_NumeroCTe.ToString();

            // With a variation of 1, the issue time is shifted one hour ahead.
            var dataEmissao = entCte.Ide_DataHoraEmissao;
            if (entCte.FusoHorarioHorasVariacao != 0)
                dataEmissao = dataEmissao.AddHours(entCte.FusoHorarioHorasVariacao);
            // The minus signs are removed from FusoHorario and a single "-" is written, so
            // "-03:00" gives "...T10:00:00-03:00". The offset written is therefore always
            // negative.
            ide.dhEmi = string.Format("{0}-{1}", dataEmissao.ToString("yyyy-MM-ddTHH:mm:ss"), entCte.FusoHorario.Replace("-", string.Empty));

            // These codes are parsed without an IsDefined check; an unknown value makes Enum.Parse
            // throw ArgumentException, which TransmitirCTe turns into Motivo.
            ide.tpImp = (PrintTypeCode)Enum.Parse(typeof(PrintTypeCode), string.Format("Item{0}", entCte.Ide_TipoImpressao));
            ide.tpEmis = (TCTeOSInfCteIdeTpEmis)Enum.Parse(typeof(TCTeOSInfCteIdeTpEmis), string.Format("Item{0}", entCte.Ide_TipoEmissao));
            ide.cDV = entCte.Ide_DigitoVerificador.ToString();
            ide.tpAmb = (OsEnvironmentType)Enum.Parse(typeof(OsEnvironmentType), string.Format("Item{0}", entCte.Ide_Ambiente));
            ide.tpCTe = (PurposeCode)Enum.Parse(typeof(PurposeCode), string.Format("Item{0}", entCte.Ide_TipoCTe));
            ide.procEmi = (TProcEmi)Enum.Parse(typeof(TProcEmi), string.Format("Item{0}", entCte.Ide_ProcessoCTe));
            ide.verProc = entCte.Ide_VersaoProcesso.ToString().Trim();

            ide.cMunEnv = entCte.Ide_CodigoMunicipioEnvio.ToString();
            ide.xMunEnv = entCte.Ide_NomeMunicipioEnvio;
            // The UF abbreviation is parsed case-sensitively; Endereco upper-cases its UF first,
            // but these ide fields do not.
            ide.UFEnv = (TUf)Enum.Parse(typeof(TUf), entCte.Ide_SiglaUFEnvio);

            // The modal is padded to two digits, so 1 becomes Item01.
            var modal = string.Format("Item{0}", entCte.Ide_Modal.ToString("00"));
            if (!Enum.IsDefined(typeof(TModTranspOS), modal))
                throw new Exception("Modal informado inválido!");
            ide.modal = (TModTranspOS)Enum.Parse(typeof(TModTranspOS), modal);

            var indIEToma = string.Format("Item{0}", entCte.Ide_TomadorPapel);
            if (!Enum.IsDefined(typeof(TCTeOSInfCteIdeIndIEToma), indIEToma))
                throw new Exception("Indicador do papel do tomador inválido!");
            ide.indIEToma = (TCTeOSInfCteIdeIndIEToma)Enum.Parse(typeof(TCTeOSInfCteIdeIndIEToma), indIEToma);

            ide.cMunIni = entCte.Ide_CodigoMunicipioInicio.ToString();
            ide.xMunIni = entCte.Ide_NomeMunicipioInicio;
            ide.UFIni = (TUf)Enum.Parse(typeof(TUf), entCte.Ide_SiglaUFInicio);
            ide.cMunFim = entCte.Ide_CodigoMunicipioFim.ToString();
            ide.xMunFim = entCte.Ide_NomeMunicipioFim;
            ide.UFFim = (TUf)Enum.Parse(typeof(TUf), entCte.Ide_SiglaUFFim);

            var modelo = string.Format("Item{0}", entCte.Ide_ModeloDocumento);
            if (!Enum.IsDefined(typeof(TModCT), modelo))
                throw new Exception("Modelo do CTe inválido!");
            ide.mod = (TModCT)Enum.Parse(typeof(TModCT), modelo);

            var tpServ = string.Format("Item{0}", entCte.Ide_TipoServico);
            if (!Enum.IsDefined(typeof(TCTeInfCteIdeTpServ), tpServ))
                throw new Exception("Tipo de serviço inválido!");
            ide.tpServ = (TCTeInfCteIdeTpServ)Enum.Parse(typeof(TCTeInfCteIdeTpServ), tpServ);

            var retira = string.Format("Item{0}", entCte.Ide_Retira);
            if (!Enum.IsDefined(typeof(TCTeInfCteIdeRetira), retira))
                throw new Exception("Indicador de retirada inválido! Informe 0 - Sim ou 1 - Não.");
            ide.retira = (TCTeInfCteIdeRetira)Enum.Parse(typeof(TCTeInfCteIdeRetira), retira);

            // Takers 0 to 3 are parties already in the document (toma3); 4 is another party,
            // sent with the Toma_ data (toma4).
            if (entCte.Ide_TipoTomador == 4)
                ide.Item = CriarTag_Toma4(entCte);
            else
            {
                // Only values 0 to 3 that have a toma3 member are accepted; 4 was handled above.
                var toma = string.Format("Item{0}", entCte.Ide_TipoTomador);
                if (!Enum.IsDefined(typeof(TCTeInfCteIdeToma3Toma), toma))
                    throw new Exception("Tomador do serviço inválido! Informe 0 - Remetente, 1 - Expedidor, 2 - Recebedor, 3 - Destinatário ou 4 - Outros.");
                ide.Item = new TCTeInfCteIdeToma3 { toma = (TCTeInfCteIdeToma3Toma)Enum.Parse(typeof(TCTeInfCteIdeToma3Toma), toma) };
            }

            return ide;
        }

        private TCTeInfCteIdeToma4 CriarTag_Toma4(CTe entCte)
        {
            // The toma4 code is fixed at Item4, which matches Ide_TipoTomador being 4.
            TCTeInfCteIdeToma4 toma = new TCTeInfCteIdeToma4 { toma = TCTeInfCteIdeToma4Toma.Item4 };

            ItemChoiceType tipo;
            // Documento decides both the value and which element, CNPJ or CPF, the serializer
            // writes.
            toma.Item = Documento(entCte.Toma_CNPJ, entCte.Toma_CPF, out tipo);
            toma.ItemElementName = tipo;

            if (!string.IsNullOrEmpty(entCte.Toma_InscricaoEstadual))
                toma.IE = entCte.Toma_InscricaoEstadual;
            toma.xNome = Limitar(entCte.Toma_NomeRazaoSocial, 60);
            // A fantasy name of two characters or fewer is left out.
            if (!string.IsNullOrEmpty(entCte.Toma_NomeFantasia) && entCte.Toma_NomeFantasia.Length > 2)
                toma.xFant = Limitar(entCte.Toma_NomeFantasia, 60);
            toma.fone = Telefone(entCte.Toma_Telefone);
            toma.enderToma = Endereco(entCte.Toma_Logradouro, entCte.Toma_Numero, entCte.Toma_Complemento, entCte.Toma_Bairro,
                entCte.Toma_CodMunicipio, entCte.Toma_NomeMunicipio, entCte.Toma_CEP, entCte.Toma_SiglaUF);
            if (!string.IsNullOrEmpty(entCte.Toma_Email))
                toma.email = Limitar(entCte.Toma_Email, 60);

            return toma;
        }

        /// <summary>
        /// The sender is left out when the entity names none.
        /// </summary>
        private TCTeInfCteRem CriarTag_Rem(CTe entCte)
        {
            // Returning null leaves the rem element out, because XmlSerializer omits null
            // reference members.
            if (string.IsNullOrEmpty(entCte.Rem_CNPJ) && string.IsNullOrEmpty(entCte.Rem_CPF))
                return null;

            TCTeInfCteRem rem = new TCTeInfCteRem();

            ItemChoiceType tipo;
            rem.Item = Documento(entCte.Rem_CNPJ, entCte.Rem_CPF, out tipo);
            rem.ItemElementName = tipo;

            if (!string.IsNullOrEmpty(entCte.Rem_InscricaoEstadual))
                rem.IE = entCte.Rem_InscricaoEstadual;
            rem.xNome = Limitar(entCte.Rem_NomeRazaoSocial, 60);
            if (!string.IsNullOrEmpty(entCte.Rem_NomeFantasia) && entCte.Rem_NomeFantasia.Length > 2)
                rem.xFant = Limitar(entCte.Rem_NomeFantasia, 60);
            rem.fone = Telefone(entCte.Rem_Telefone);
            rem.enderReme = Endereco(entCte.Rem_Logradouro, entCte.Rem_Numero, entCte.Rem_Complemento, entCte.Rem_Bairro,
                entCte.Rem_CodMunicipio, entCte.Rem_NomeMunicipio, entCte.Rem_CEP, entCte.Rem_SiglaUF);
            if (!string.IsNullOrEmpty(entCte.Rem_Email))
                rem.email = Limitar(entCte.Rem_Email, 60);

            return rem;
        }

        /// <summary>
        /// The recipient is left out when the entity names none.
        /// </summary>
        private TCTeInfCteDest CriarTag_Dest(CTe entCte)
        {
            if (string.IsNullOrEmpty(entCte.Dest_CNPJ) && string.IsNullOrEmpty(entCte.Dest_CPF))
                return null;

            TCTeInfCteDest dest = new TCTeInfCteDest();

            ItemChoiceType tipo;
            dest.Item = Documento(entCte.Dest_CNPJ, entCte.Dest_CPF, out tipo);
            dest.ItemElementName = tipo;

            if (!string.IsNullOrEmpty(entCte.Dest_InscricaoEstadual))
                dest.IE = entCte.Dest_InscricaoEstadual;
            // Unlike rem and toma4, the recipient gets no fantasy name.
            dest.xNome = Limitar(entCte.Dest_NomeRazaoSocial, 60);
            dest.fone = Telefone(entCte.Dest_Telefone);
            dest.enderDest = Endereco(entCte.Dest_Logradouro, entCte.Dest_Numero, entCte.Dest_Complemento, entCte.Dest_Bairro,
                entCte.Dest_CodMunicipio, entCte.Dest_NomeMunicipio, entCte.Dest_CEP, entCte.Dest_SiglaUF);
            if (!string.IsNullOrEmpty(entCte.Dest_Email))
                dest.email = Limitar(entCte.Dest_Email, 60);

            return dest;
        }

        private TCTeInfCteInfCTeNorm CriarTag_InfCTeNorm(CTe entCte)
        {
            TCTeInfCteInfCTeNorm inf = new TCTeInfCteInfCTeNorm();

            // These checks throw before any tag is built, so a document without quantities or a
            // predominant product is never serialized.
            if (entCte.Carga_Quantidades.Count == 0)
                throw new Exception("Informe ao menos uma quantidade da carga!");
            if (string.IsNullOrWhiteSpace(entCte.Carga_ProdutoPredominante))
                throw new Exception("Informe o produto predominante da carga!");

            TCTeInfCteInfCTeNormInfCarga carga = inf.infCarga = new TCTeInfCteInfCTeNormInfCarga();
            // vCarga is omitted for zero or negative values, and is formatted with two decimals
            // and '.' as the separator.
            if (entCte.Carga_ValorTotal > 0)
                carga.vCarga = FormatHelper.ValorDecimalToString(entCte.Carga_ValorTotal, _decimal2casas, '.');
            carga.proPred = Limitar(entCte.Carga_ProdutoPredominante, 60);
            if (!string.IsNullOrEmpty(entCte.Carga_OutrasCaracteristicas))
                carga.xOutCat = Limitar(entCte.Carga_OutrasCaracteristicas, 30);

            List<TCTeInfCteInfCTeNormInfCargaInfQ> quantidades = new List<TCTeInfCteInfCTeNormInfCargaInfQ>();
            foreach (CTeCargaQuantidade item in entCte.Carga_Quantidades)
            {
                // The unit code is padded to two digits, so "1" gives Item01; a null code gives
                // Item00 and must exist in the enum or this throws.
                var unidade = string.Format("Item{0}", (item.CodigoUnidade ?? string.Empty).PadLeft(2, '0'));
                if (!Enum.IsDefined(typeof(TCTeInfCteInfCTeNormInfCargaInfQCUnid), unidade))
                    throw new Exception("Unidade de medida da carga inválida!");
                quantidades.Add(new TCTeInfCteInfCTeNormInfCargaInfQ
                {
                    cUnid = (TCTeInfCteInfCTeNormInfCargaInfQCUnid)Enum.Parse(typeof(TCTeInfCteInfCTeNormInfCargaInfQCUnid), unidade),
                    tpMed = Limitar(item.TipoMedida, 20),
                    qCarga = FormatHelper.ValorDecimalToString(item.Quantidade, _decimal4casas, '.')
                });
            }
            carga.infQ = quantidades.ToArray();

            // infDoc is built only when NF-e keys exist. Each key is reduced to its digits, and an
            // empty PIN becomes null so that it is omitted.
            if (entCte.Doc_NFe.Count > 0)
            {
                inf.infDoc = new TCTeInfCteInfCTeNormInfDoc
                {
                    infNFe = entCte.Doc_NFe.Select(d => new TCTeInfCteInfCTeNormInfDocInfNFe
                    {
                        chave = TextoHelper.SomenteNumeros(d.Chave),
                        PIN = string.IsNullOrEmpty(d.PIN) ? null : d.PIN
                    }).ToArray()
                };
            }

            // The road modal is the one whose layout the document carries; the other modals have
            // no data on the entity.
            if (entCte.Ide_Modal == 1)
            {
                // The rodo group is serialized on its own, and its root element goes into Any.
                // RNTRC is padded to 8, so a null value becomes "00000000".
                inf.infModal = new TCTeOSInfCteInfCTeNormInfModal
                {
                    versaoModal = "4.00",
                    Any = new rodo { RNTRC = (entCte.Rodo_RNTRC ?? string.Empty).PadLeft(8, '0') }
                        .Serializar<rodo>("http://www.portalfiscal.inf.br/cte").DocumentElement
                };
            }
            else
                throw new Exception("Modal informado inválido!");

            return inf;
        }

        /// <summary>
        /// CNPJ takes precedence; without one the CPF is used, padded to 11 digits.
        /// </summary>
        private static string Documento(string cnpj, string cpf, out ItemChoiceType tipo)
        {
            // A CNPJ is padded to 14 digits. Without one, a null CPF still yields eleven zeros and
            // the CPF element.
            if (!string.IsNullOrEmpty(cnpj))
            {
                tipo = ItemChoiceType.CNPJ;
                return cnpj.PadLeft(14, '0');
            }
            tipo = ItemChoiceType.CPF;
            return (cpf ?? string.Empty).PadLeft(11, '0');
        }

        private static TEndereco Endereco(string logradouro, string numero, string complemento, string bairro,
            int codMunicipio, string nomeMunicipio, string cep, string uf)
        {
            TEndereco end = new TEndereco();
            end.xLgr = logradouro;
            // An empty number is sent as "0".
            end.nro = string.IsNullOrEmpty(numero) ? "0" : numero;
            if (!string.IsNullOrEmpty(complemento))
                end.xCpl = complemento;
            end.xBairro = bairro;
            end.cMun = codMunicipio.ToString();
            end.xMun = nomeMunicipio;
            // The CEP is omitted when empty; otherwise it is padded to eight digits, so "1310100"
            // becomes "01310100".
            if (!string.IsNullOrEmpty(cep))
                end.CEP = cep.PadLeft(8, '0');
            // uf is required: it is upper-cased and then parsed, so "sp" is accepted as SP.
            end.UF = (TUf)Enum.Parse(typeof(TUf), uf.ToUpper());
            return end;
        }

        /// <summary>
        /// Phones shorter than 6 characters are left out.
        /// </summary>
        private static string Telefone(string telefone)
        {
            // "12345" is dropped and "123456" is kept; null or empty gives null, so the element is
            // omitted.
            return !string.IsNullOrEmpty(telefone) && telefone.Length >= 6 ? telefone : null;
        }

        private static string Limitar(string texto, int tamanho)
        {
            // Null passes through unchanged; for example, "abcdef" limited to 3 gives "abc".
            return texto != null && texto.Length > tamanho ? texto.Substring(0, tamanho) : texto;
        }
    }
}
