/*
 * Builds a CT-e OS document for layout version 4.00 from a CTe entity, signs it, wraps it in a
 * SOAP envelope and can send it to the authorization web service. TransmitirCTeOS and
 * GerarXMLEnvio both call GerarCTeOS, which assembles the typed schema object tag by tag through
 * the CriarTag_ methods. It then serializes that object, signs the infCte element and appends the
 * signature to the root. CriarEnvelope removes the first child of the signed document and places
 * the gzip-compressed, Base64-encoded remainder inside cteDadosMsg. ProcessarRetorno copies the
 * service answer back onto the same entity. Most builders also write truncated text and computed
 * key fields back into the entity they receive, so the caller sees those changes after any call.
 */
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.Schemas.CTe_4_00.cteOS_v4_00;
using Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00;
using Jalritor.CT_e.UtilCTe;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using TUf = Jalritor.CT_e.Schemas.CTe_4_00.cteOS_v4_00.TUf;
using ItemChoiceType = Jalritor.CT_e.Schemas.CTe_4_00.cteOS_v4_00.ItemChoiceType;
using ItemChoiceType1 = Jalritor.CT_e.Schemas.CTe_4_00.cteOS_v4_00.ItemChoiceType1;

namespace Jalritor.CT_e.EnvioCTeOS_4_00
{
    /// <summary>
    /// Exposes a transmission path and an envelope-only path. Neither public method throws:
    /// failures are caught and reported through the entity's Motivo, and the entity passed in is
    /// returned.
    /// </summary>
    public class EnvioCTeOS_4_00
    {
        /// <summary>
        /// Decimal places passed to FormatHelper for monetary values and rates. Only the service
        /// quantity qCarga uses the four-place value.
        /// </summary>
        private int _decimal2casas = 2;
        private int _decimal4casas = 4;

        /// <summary>
        /// Runs in a fixed order: expiry check, URL lookup, XML generation, saving the unenveloped
        /// XML, enveloping, schema validation, sending, then reading the return. Any exception
        /// along the way stops the sequence and leaves "Erro: " plus its message in Motivo, so a
        /// failure after sending can still overwrite a status already written.
        /// </summary>
        public CTe TransmitirCTeOS(CTe cte, X509Certificate2 certificado)
        {
            try
            {
                // The expiry string is turned into a DateTime by the Date extension and compared
                // with the current local time. A certificate that expires later today still
                // passes, because the comparison is against DateTime.Now.
                if (certificado.GetExpirationDateString().Date() < DateTime.Now)
                {
                    throw new Exception(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
                }

                // The endpoint is chosen from the entity before any XML is built, so an entity the
                // lookup cannot handle fails here and nothing is saved.
                string enderecoWebService = WebServiceURL_4_00.DefineURLAutorizacaoOS(cte);

                // Works out the output folders from the emission date and the save path; CTe_Envio
                // below is the folder for the outgoing file.
                Patch_Arquivos patch = new Patch_Arquivos(cte.Ide_DataHoraEmissao, cte.Path_Salvar);

                // Also fills the entity's access key, check digit and numeric code, and these are
                // needed for the file name on the next call.
                XmlDocument xmlEnvioCte = GerarCTeOS(cte, certificado);

                XmlHelper xmlHelper = new XmlHelper();
                // Saves the signed document before CriarEnvelope removes its first child. Calling
                // these two in the other order would save an incomplete document.
                cte.XmlEnvio = xmlHelper.SalvarXML(xmlEnvioCte, cte.Ide_ChaveAcessoCTe, patch.CTe_Envio, Tipo_Prefixo_Arquivo_CTE.env_);

                // The UF code is passed in, but the envelope is built from a fixed template.
                XmlDocument xmlEnvelope = CriarEnvelope(xmlEnvioCte, cte.Ide_CodUFEmitente.ToString());

                // Validates the whole envelope, not just the CT-e, so a missing or empty
                // cteDadosMsg is reported here, before anything is sent.
                ValidarXml_4_00.ValidarXMLEnvio_OS(xmlEnvelope);

                Transmissao transmissao = new Transmissao();
                // The last argument is passed as null, and the answer comes back as an XmlDocument
                // for ProcessarRetorno.
                XmlDocument xmlRetorno = transmissao.TransmitirCTE(xmlEnvelope, certificado, enderecoWebService, null);


                // Receives the envelope rather than the CT-e, because ProcessarRetorno rebuilds
                // the readable XML from the compressed payload.
                ProcessarRetorno(cte, xmlEnvelope, xmlRetorno);
            }
            catch (Exception ex)
            {
                cte.Motivo = "Erro: " + ex.Message;
            }

            return cte;
        }

        /// <summary>
        /// Does the same generation and enveloping as TransmitirCTeOS, but stores the envelope text
        /// in XmlEnvio and sends nothing. No file is saved, no validation runs, and Situacao is
        /// left unchanged.
        /// </summary>
        public CTe GerarXMLEnvio(CTe cte, X509Certificate2 certificado)
        {
            try
            {
                XmlDocument xmlEnvioCTe = GerarCTeOS(cte, certificado);

                // CriarEnvelope removes the first child of xmlEnvioCTe, and that document is not
                // used after this call.
                XmlDocument xmlEnvelope = this.CriarEnvelope(xmlEnvioCTe, cte.Ide_CodUFEmitente.ToString());

                cte.XmlEnvio = xmlEnvelope.InnerXml;
            }
            catch (Exception ex)
            {
                cte.Motivo = "Erro: " + ex.Message;
            }

            return cte;
        }

        /// <summary>
        /// Decides the final status from the service answer. The "67" model is handed to
        /// ConsultaReciboCTe, and any other model is read directly from cStat, xMotivo and nRec.
        /// </summary>
        private void ProcessarRetorno(CTe cte, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string strCTe = null;

            // Decodes Base64 and then gunzips the payload, which undoes CriarEnvelope. This
            // replaces the XmlEnvio set when the file was saved with the unenveloped document as
            // it was actually sent.
            if (xmlEnvio.GetElementsByTagName("cteDadosMsg").Count > 0)
            {
                strCTe = xmlEnvio.GetElementsByTagName("cteDadosMsg")[0].InnerXml;
                UTF8Encoding encoding = new UTF8Encoding();

                cte.XmlEnvio = encoding.GetString(new XmlHelper().DecompressGzip(XmlHelper.FromBase64(strCTe)));
            }

            // For model "67" the raw answer is kept in XmlRetConsulta, and the status fields are
            // filled by ConsultaReciboCTe instead of by the code below.
            if (cte.Ide_ModeloDocumento.Equals("67"))
            {
                cte.XmlRetConsulta = xmlRetorno.InnerXml;
                ConsultaReciboCTe processarRetorno = new ConsultaReciboCTe();
                processarRetorno.ProcessarRetorno(cte, xmlRetorno);
            }
            else
            {
                // Each tag is optional in the answer. When a tag is missing its value stays empty,
                // so a reply with none of them gives Motivo " - " and an empty nRec.
                string strCStat = string.Empty;
                if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                    strCStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

                string strXMotivo = string.Empty;
                if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                    strXMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

                string strNRec = string.Empty;
                if (xmlRetorno.GetElementsByTagName("nRec").Count > 0)
                    strNRec = xmlRetorno.GetElementsByTagName("nRec")[0].InnerText;

                // Motivo reads as code and text, for example cStat "103" with xMotivo "Lote
                // recebido" gives "103 - Lote recebido".
                string msg = string.Format("{0} - {1}", strCStat, strXMotivo);

                cte.Motivo = msg;
                cte.nRec = strNRec;

                // Only cStat "103" gives Situacao 2; any other code, an empty one included, gives
                // 3.
                if (strCStat.Equals("103"))
                {
                    cte.Situacao = 2;
                }
                else
                {
                    cte.Situacao = 3;
                }
            }
        }

        /// <summary>
        /// Takes the signed document and returns the SOAP envelope that carries it. The input
        /// document is changed: its first child is removed before the rest is compressed.
        /// </summary>
        private XmlDocument CriarEnvelope(XmlDocument xmlCTe, string codUF)
        {
            // Throws before any XML is loaded when that envelope collection is empty, so an
            // envelope is never built in that case.
            if (SOAP_Envelopes.CTeRecepcaoEventoV4.Count() == 0)
                throw new Exception("O envelope SOAP do CT-e de envio não foi localizado");

            XmlDocument xmlEnvelope = new XmlDocument();

            xmlEnvelope.LoadXml(SOAP_Envelopes.CTeRecepcaoOSV4);

            // When the template has no cteDadosMsg element, the envelope is returned without the
            // document, and xmlCTe is left unchanged.
            if (xmlEnvelope.GetElementsByTagName("cteDadosMsg").Count > 0)
            {
                XmlNode env = xmlEnvelope.GetElementsByTagName("cteDadosMsg")[0];

                // Removes the first node of the document, so that node is not part of the
                // compressed text.
                xmlCTe.RemoveChild(xmlCTe.FirstChild);

                // InnerXml is gzip-compressed and then Base64-encoded; ProcessarRetorno applies
                // the reverse steps in the reverse order.
                env.InnerXml = XmlHelper.ToBase64(XmlHelper.CompressGzip(xmlCTe.InnerXml));
            }

            return xmlEnvelope;
        }

        /// <summary>
        /// Fills the entity's key fields, builds every group of infCte through the CriarTag_
        /// methods, serializes, adjusts, signs, and returns the signed document. The key must exist
        /// before the ide group is built, because it is used for the Id and for cCT and cDV.
        /// </summary>
        private XmlDocument GerarCTeOS(CTe entCte, X509Certificate2 certificado)
        {
            #region Prepara XML CTe

            TCTeOS cte = new TCTeOS();

            TCTeOSInfCte envio = new TCTeOSInfCte();
            cte.infCte = new TCTeOSInfCte();
            // The instance created on the line above is replaced at once. Only envio is filled,
            // and it is the infCte that gets serialized.
            cte.infCte = envio;

            cte.versao = "4.00";

            // A numeric code of zero means none was given, so one is derived and written back into
            // the entity for later calls to reuse.
            if (entCte.Ide_CodNumericoChaveAcesso == 0)
            {
                // Takes the last two digits of the CT-e number, left-padded: number 7 gives "07"
                // and 1234 gives "34".
                string strCrypt = entCte.Ide_NumeroCTe.ToString().PadLeft(2, '0');
                strCrypt = strCrypt.Substring(strCrypt.Length - 2);

                // The six ddMMyy digits followed by those two digits form an eight-digit value
                // converted with Int. If the day starts with zero, that zero disappears in the
                // integer and PadLeft(8) in the key brings it back.
                entCte.Ide_CodNumericoChaveAcesso =
                    string.Format("{0}{1}", entCte.Ide_DataHoraEmissao.ToString("ddMMyy"), strCrypt).Int();
            }

            // Concatenates the key fields in this order: UF, yyMM of emission, CNPJ to 14 digits,
            // model to 2, series to 3, number to 9, emission type, and numeric code to 8. With a
            // two-digit UF and a one-digit emission type this gives 43 characters.
            string chaveBase = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}",
                                             entCte.Ide_CodUFEmitente,
                                             entCte.Ide_DataHoraEmissao.ToString("yyMM"),
                                             entCte.Emit_CNPJ.PadLeft(14, '0'),
                                             entCte.Ide_ModeloDocumento.PadLeft(2, '0'),
                                             entCte.Ide_Serie.ToString().PadLeft(3, '0'),
                                             entCte.Ide_NumeroCTe.ToString().PadLeft(9, '0'),
                                             entCte.Ide_TipoEmissao.ToString(),
                                             entCte.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0'));

            int strIdIDigitoVerificador;
            // GerarChaveCompleta returns the key with its check digit, and the same digit comes
            // back through the out parameter for cDV.
            string chaveCompleta = CTeHelper.GerarChaveCompleta(chaveBase, out strIdIDigitoVerificador);

            // The infCte Id is "CTe" followed by the complete key, and the signature below refers
            // to this element.
            envio.Id = string.Format("CTe{0}", chaveCompleta);
            envio.versao = "4.00";

            // These values are stored before CriarTag_TCTeOSInfCteIde reads them: cDV comes from
            // Ide_DigitoVerificador, not from the chave parameter.
            entCte.Ide_DigitoVerificador = strIdIDigitoVerificador;
            entCte.Ide_ChaveAcessoCTe = chaveCompleta;

            envio.ide = CriarTag_TCTeOSInfCteIde(entCte, chaveCompleta);

            envio.compl = CriarTag_TCTeOSInfCteCompl(entCte);

            envio.emit = CriarTag_TCTeOSInfCteEmit(entCte);

            envio.toma = CriarTag_TCTeOSInfCteToma(entCte);

            envio.vPrest = CriarTag_TCTeOSInfCteVPrest(entCte);

            envio.imp = CriarTag_TCTeOSInfCteImp(entCte);

            // Items receives the single-element array built by CriarTag_Informacoes, which carries
            // the normal-CT-e group.
            envio.Items = CriarTag_Informacoes(entCte);

            envio.autXML = CriarTag_TCTeOSInfCteAutXML(entCte);

            envio.infRespTec = CriarTag_TinfRespTec(entCte);

            // Runs after the key and check digit are stored on the entity, so any entity values
            // the QR code helper reads are already filled.
            cte.infCTeSupl = CriarTag_TMDFeInfMDFeSupl(entCte, certificado);

            // Serializes with the CT-e namespace as default; the modal group is serialized
            // separately into an element in CriarTag_ModalRodoviarioOS.
            XmlDocument cteXML = cte.Serializar<TCTeOS>("http://www.portalfiscal.inf.br/cte");

            XmlHelper xmlHelper = new XmlHelper();

            // The document is adjusted before it is signed. Any change made after signing would no
            // longer match the signature.
            xmlHelper.AjustarXML(cteXML);

            // Signs the element named infCte with the certificate and returns the signature
            // element, which is not yet attached to the document.
            XmlElement xmlAssinado = AssinarXML.AssinarXmlCte(cteXML, "infCte", certificado);

            // XmlNodeList returns null for an index that does not exist, so without a CTeOS
            // element the signature is never attached and the document is returned unsigned.
            var cteOS = cteXML.GetElementsByTagName("CTeOS")[0];

            if (cteOS != null)
                cteOS.AppendChild(xmlAssinado);

            string xml = cteXML.InnerXml;

            // An empty InnerXml means serialization produced nothing, and this is reported as an
            // exception to the public caller's Motivo.
            if (xml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            #endregion Prepara XML CTe

            return cteXML;
        }

        /// <summary>
        /// Builds the identification group. Numeric codes become schema enum members by name in the
        /// "Item" + value form, for example UF code 35 gives "Item35". Where IsDefined is checked,
        /// an unknown value gives a readable message; the other Enum.Parse calls throw the
        /// framework's ArgumentException.
        /// </summary>
        public TCTeOSInfCteIde CriarTag_TCTeOSInfCteIde(CTe entCte, string chave)
        {
            TCTeOSInfCteIde ide = new TCTeOSInfCteIde();
            var type = string.Format("Item{0}", entCte.Ide_CodUFEmitente);
            if (!Enum.IsDefined(typeof(TCodUfIBGE), type))
                throw new Exception("UF do emitente inválido!");
            ide.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), type);
            // The numeric code is padded to 8 digits, the same way as in the key, so both always
            // hold the same value.
            ide.cCT = entCte.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0');

            if (entCte.Ide_CFOP.Length != 4)
                throw new Exception("CFOP inválido!");
            ide.CFOP = entCte.Ide_CFOP;

            // Text over 60 characters is truncated in the entity itself, and the shortened text is
            // what the caller sees afterwards.
            if (entCte.Ide_NaturezaOperacao.Length > 60)
                entCte.Ide_NaturezaOperacao = entCte.Ide_NaturezaOperacao.Substring(0, 60);
            ide.natOp = entCte.Ide_NaturezaOperacao;

            var modelo = string.Format("Item{0}", entCte.Ide_ModeloDocumento);
            if (!Enum.IsDefined(typeof(TModCTOS), modelo))
                throw new Exception("Modelo do CTe inválido!");
            ide.mod = (TModCTOS)Enum.Parse(typeof(TModCTOS), modelo);
            ide.serie = entCte.Ide_Serie.ToString();
            ide.nCT = entCte.Ide_NumeroCTe.ToString();

            var dataEmissao = entCte.Ide_DataHoraEmissao;
            // Shifts the emission time by the configured hours before formatting; zero leaves it
            // unchanged.
            if (entCte.FusoHorarioHorasVariacao != 0)
                dataEmissao = dataEmissao.AddHours(entCte.FusoHorarioHorasVariacao);
            // The sign is always written as "-": FusoHorario "-03:00" and "03:00" both end as
            // "...T10:00:00-03:00".
            ide.dhEmi = string.Format("{0}-{1}", dataEmissao.ToString("yyyy-MM-ddTHH:mm:ss"), entCte.FusoHorario.Replace("-", string.Empty));

            var impressao = string.Format("Item{0}", entCte.Ide_TipoImpressao);
            ide.tpImp = (PrintTypeCode)Enum.Parse(typeof(PrintTypeCode), impressao);

            var emissao = string.Format("Item{0}", entCte.Ide_TipoEmissao);
            ide.tpEmis = (TCTeOSInfCteIdeTpEmis)Enum.Parse(typeof(TCTeOSInfCteIdeTpEmis), emissao);

            // Comes from the out value stored in GerarCTeOS, so this method gives a wrong cDV if
            // it is called on its own before the key is generated.
            ide.cDV = entCte.Ide_DigitoVerificador.ToString();

            var ambiente = string.Format("Item{0}", entCte.Ide_Ambiente);
            ide.tpAmb = (OsEnvironmentType)Enum.Parse(typeof(OsEnvironmentType), ambiente);

            var tipoCTe = string.Format("Item{0}", entCte.Ide_TipoCTe);
            ide.tpCTe = (PurposeCode)Enum.Parse(typeof(PurposeCode), tipoCTe);

            var procesEmissao = string.Format("Item{0}", entCte.Ide_ProcessoCTe);
            ide.procEmi = (TProcEmi)Enum.Parse(typeof(TProcEmi), procesEmissao);

            ide.verProc = entCte.Ide_VersaoProcesso.ToString().Trim();

            ide.cMunEnv = entCte.Ide_CodigoMunicipioEnvio.ToString();
            ide.xMunEnv = entCte.Ide_NomeMunicipioEnvio;
            // UF abbreviations are parsed by name with case, so "sp" fails where "SP" works;
            // unlike the emitter UF, these are not converted to upper case.
            ide.UFEnv = (TUf)Enum.Parse(typeof(TUf), entCte.Ide_SiglaUFEnvio);

            // The modal is formatted with two digits, so 1 gives "Item01" and 10 gives "Item10".
            var modal = string.Format("Item{0}", entCte.Ide_Modal.ToString("00"));
            if (!Enum.IsDefined(typeof(TModTranspOS), modal))
                throw new Exception("Modal informado inválido!");
            ide.modal = (TModTranspOS)Enum.Parse(typeof(TModTranspOS), modal);

            var tpService = string.Format("Item{0}", entCte.Ide_TipoServico);
            ide.tpServ = (TCTeOSInfCteIdeTpServ)Enum.Parse(typeof(TCTeOSInfCteIdeTpServ), tpService);

            var indIEToma = string.Format("Item{0}", entCte.Ide_TomadorPapel);
            if (!Enum.IsDefined(typeof(TCTeOSInfCteIdeIndIEToma), indIEToma))
                throw new Exception("Indicador do papel do tomador inválido!");
            ide.indIEToma = (TCTeOSInfCteIdeIndIEToma)Enum.Parse(typeof(TCTeOSInfCteIdeIndIEToma), indIEToma);

            ide.cMunIni = entCte.Ide_CodigoMunicipioInicio.ToString();
            ide.xMunIni = entCte.Ide_NomeMunicipioInicio.ToString();
            ide.UFIni = (TUf)Enum.Parse(typeof(TUf), entCte.Ide_SiglaUFInicio);
            // The Specified flags must be set, or the serializer leaves UFIni and UFFim out of the
            // XML.
            ide.UFIniSpecified = true;

            ide.cMunFim = entCte.Ide_CodigoMunicipioFim.ToString();
            ide.xMunFim = entCte.Ide_NomeMunicipioFim.ToString();
            ide.UFFim = (TUf)Enum.Parse(typeof(TUf), entCte.Ide_SiglaUFFim);
            ide.UFFimSpecified = true;

            ide.infPercurso = CriarTag_TCTeOSInfCteIdeInfPercurso(entCte);

            return ide;
        }

        /// <summary>
        /// Returns null for an empty route so the infPercurso element is left out. Otherwise it
        /// returns one UFPer per item, in the entity's order.
        /// </summary>
        private TCTeOSInfCteIdeInfPercurso[] CriarTag_TCTeOSInfCteIdeInfPercurso(CTe entCte)
        {
            if (entCte.OS_Percurso.Count == 0)
                return null;

            List<TCTeOSInfCteIdeInfPercurso> listaInfPercurso = new List<TCTeOSInfCteIdeInfPercurso>();
            TCTeOSInfCteIdeInfPercurso infPercurso;

            foreach (CTeOSPercurso percurso in entCte.OS_Percurso)
            {
                infPercurso = new TCTeOSInfCteIdeInfPercurso();
                listaInfPercurso.Add(infPercurso);

                infPercurso.UFPer = (TUf)Enum.Parse(typeof(TUf), percurso.SiglaUF);
            }
            return listaInfPercurso.ToArray();
        }

        /// <summary>
        /// Builds the complement group only when at least one part is present, and returns null
        /// otherwise so the element is not sent. Over-long text is truncated in the entity, and
        /// more than 10 observations of either kind throws.
        /// </summary>
        internal TCTeOSInfCteCompl CriarTag_TCTeOSInfCteCompl(CTe entCte)
        {
            bool enviaTag = false;
            TCTeOSInfCteCompl compl = new TCTeOSInfCteCompl();

            if (!string.IsNullOrEmpty(entCte.Compl_AdicionalTransporte))
            {
                // Limits are 15 characters for transport, 30 for service, 20 for the issuing
                // employee and 2000 for general notes.
                if (entCte.Compl_AdicionalTransporte.Length > 15)
                    entCte.Compl_AdicionalTransporte = entCte.Compl_AdicionalTransporte.Substring(0, 15);
                compl.xCaracAd = entCte.Compl_AdicionalTransporte;
                enviaTag = true;
            }
            if (!string.IsNullOrEmpty(entCte.Compl_AdicionalSerico))
            {
                if (entCte.Compl_AdicionalSerico.Length > 30)
                    entCte.Compl_AdicionalSerico = entCte.Compl_AdicionalSerico.Substring(0, 30);
                compl.xCaracSer = entCte.Compl_AdicionalSerico;
                enviaTag = true;
            }
            if (!string.IsNullOrEmpty(entCte.Compl_FuncionarioEmissor))
            {
                if (entCte.Compl_FuncionarioEmissor.Length > 20)
                    entCte.Compl_FuncionarioEmissor = entCte.Compl_FuncionarioEmissor.Substring(0, 20);
                compl.xEmi = entCte.Compl_FuncionarioEmissor;
                enviaTag = true;
            }
            if (!string.IsNullOrEmpty(entCte.Compl_ObservacoesGerais))
            {
                if (entCte.Compl_ObservacoesGerais.Length > 2000)
                    entCte.Compl_ObservacoesGerais = entCte.Compl_ObservacoesGerais.Substring(0, 2000);
                compl.xObs = entCte.Compl_ObservacoesGerais;
                enviaTag = true;
            }
            if (entCte.Compl_Observacao.Count() > 0)
            {
                // Exactly 10 observations is allowed and 11 throws; the fiscal observations below
                // follow the same limit.
                if (entCte.Compl_Observacao.Count > 10)
                    throw new Exception("Observações do contribuinte não pode conter mais de 10 itens!");

                List<TCTeOSInfCteComplObsCont> list = new List<TCTeOSInfCteComplObsCont>();
                foreach (CTeObservacao item in entCte.Compl_Observacao)
                {
                    list.Add(new TCTeOSInfCteComplObsCont()
                    {
                        xCampo = item.Campo,
                        xTexto = item.Texto
                    });
                }
                compl.ObsCont = list.ToArray();
                enviaTag = true;
            }
            if (entCte.Compl_ObservacaoFisco.Count() > 0)
            {
                if (entCte.Compl_ObservacaoFisco.Count > 10)
                    throw new Exception("Observações ao fisco não pode conter mais de 10 itens!");

                List<TCTeOSInfCteComplObsFisco> list = new List<TCTeOSInfCteComplObsFisco>();
                foreach (CTeObservacaoFisco item in entCte.Compl_ObservacaoFisco)
                {
                    list.Add(new TCTeOSInfCteComplObsFisco()
                    {
                        xCampo = item.Campo,
                        xTexto = item.Texto
                    });
                }
                compl.ObsFisco = list.ToArray();
                enviaTag = true;
            }

            return enviaTag ? compl : null;
        }

        /// <summary>
        /// Builds the emitter group. The CNPJ is padded to 14 digits, the company name is truncated
        /// to 60 characters in the entity, and the address is always created.
        /// </summary>
        internal TCTeOSInfCteEmit CriarTag_TCTeOSInfCteEmit(CTe entCte)
        {
            TCTeOSInfCteEmit emit = new TCTeOSInfCteEmit();
            emit.CNPJ = entCte.Emit_CNPJ.ToString().PadLeft(14, '0');

            if (!string.IsNullOrEmpty(entCte.Emit_InscricaoEstadual))
                emit.IE = entCte.Emit_InscricaoEstadual;

            if (!string.IsNullOrEmpty(entCte.Emit_InscricaoEstadualST))
                emit.IEST = entCte.Emit_InscricaoEstadualST;

            if (entCte.Emit_NomeRazaoSocial.Length > 60)
                entCte.Emit_NomeRazaoSocial = entCte.Emit_NomeRazaoSocial.Substring(0, 60);
            emit.xNome = entCte.Emit_NomeRazaoSocial;

            if (!string.IsNullOrEmpty(entCte.Emit_NomeFantasia))
            {
                if (entCte.Emit_NomeFantasia.Length > 60)
                    entCte.Emit_NomeFantasia = entCte.Emit_NomeFantasia.Substring(0, 60);
                emit.xFant = entCte.Emit_NomeFantasia;
            }

            // CRT is optional. A blank code leaves it unset, while a code with no matching enum
            // member throws with a specific message.
            if (!string.IsNullOrWhiteSpace(entCte.Emit_CodigoRegimeTributario))
            {
                var type = string.Format("Item{0}", entCte.Emit_CodigoRegimeTributario);
                if (!Enum.IsDefined(typeof(TaxRegimeCode), type))
                    throw new Exception("CRT da empresa emissora informado é inválido!");
                emit.CRT = (TaxRegimeCode)Enum.Parse(typeof(TaxRegimeCode), type);
            }

            TEndeEmi enderEmit = emit.enderEmit = new TEndeEmi();

            enderEmit.xLgr = entCte.Emit_Logradouro;

            // An empty street number is sent as "0", so the number field is never blank.
            enderEmit.nro = string.IsNullOrEmpty(entCte.Emit_Numero) ? "0" : entCte.Emit_Numero;

            if (!string.IsNullOrEmpty(entCte.Emit_Complemento))
                enderEmit.xCpl = entCte.Emit_Complemento;

            enderEmit.xBairro = entCte.Emit_Bairro;

            enderEmit.cMun = entCte.Emit_CodMunicipio.ToString();

            enderEmit.xMun = entCte.Emit_NomeMunicipio;

            if (!string.IsNullOrEmpty(entCte.Emit_CEP))
                enderEmit.CEP = entCte.Emit_CEP.ToString().PadLeft(8, '0');

            // The emitter UF is converted to upper case before parsing and must be a member of
            // TUF_sem_EX.
            var siglaUF = entCte.Emit_SiglaUF.ToUpper();
            enderEmit.UF = (TUF_sem_EX)Enum.Parse(typeof(TUF_sem_EX), siglaUF);

            // Phones shorter than 6 characters are left out silently, with no error.
            if (!string.IsNullOrEmpty(entCte.Emit_Telefone))
                if (entCte.Emit_Telefone.Length >= 6)
                    enderEmit.fone = entCte.Emit_Telefone;

            return emit;
        }

        /// <summary>
        /// Builds the service taker. A non-empty CNPJ takes priority and is padded to 14 digits;
        /// otherwise the CPF is padded to 11. Name and e-mail are truncated to 60 characters in the
        /// entity.
        /// </summary>
        private TCTeOSInfCteToma CriarTag_TCTeOSInfCteToma(CTe entCte)
        {
            TCTeOSInfCteToma toma = new TCTeOSInfCteToma();

            if (!string.IsNullOrEmpty(entCte.Toma_CNPJ))
            {
                toma.Item = entCte.Toma_CNPJ.ToString().PadLeft(14, '0');
                toma.ItemElementName = ItemChoiceType.CnpjTaxId;
            }
            else
            {
                toma.Item = entCte.Toma_CPF.ToString().PadLeft(11, '0');
                toma.ItemElementName = ItemChoiceType.CPF;
            }
            if (!string.IsNullOrEmpty(entCte.Toma_InscricaoEstadual))
                toma.IE = entCte.Toma_InscricaoEstadual;

            if (entCte.Toma_NomeRazaoSocial.Length > 60)
                entCte.Toma_NomeRazaoSocial = entCte.Toma_NomeRazaoSocial.Substring(0, 60);
            toma.xNome = entCte.Toma_NomeRazaoSocial;

            // A trade name of 2 characters or fewer is left out, as is a phone under 6 characters.
            if (!string.IsNullOrEmpty(entCte.Toma_NomeFantasia))
                if (entCte.Toma_NomeFantasia.Length > 2)
                    toma.xFant = entCte.Toma_NomeFantasia;

            if (!string.IsNullOrEmpty(entCte.Toma_Telefone))
                if (entCte.Toma_Telefone.Length >= 6)
                    toma.fone = entCte.Toma_Telefone;

            if (!string.IsNullOrEmpty(entCte.Toma_Email))
            {
                if (entCte.Toma_Email.Length > 60)
                    entCte.Toma_Email = entCte.Toma_Email.Substring(0, 60);
                toma.email = entCte.Toma_Email;
            }

            TEndereco end = toma.enderToma = new TEndereco();

            end.xLgr = entCte.Toma_Logradouro;

            // As for the emitter, an empty number becomes "0". The country code is sent only when
            // it is positive, and the country name only when it is present.
            end.nro = string.IsNullOrEmpty(entCte.Toma_Numero) ? "0" : entCte.Toma_Numero;

            if (!string.IsNullOrEmpty(entCte.Toma_Complemento))
                end.xCpl = entCte.Toma_Complemento;

            end.xBairro = entCte.Toma_Bairro;

            end.cMun = entCte.Toma_CodMunicipio.ToString();

            end.xMun = entCte.Toma_NomeMunicipio;

            if (!string.IsNullOrEmpty(entCte.Toma_CEP))
                end.CEP = entCte.Toma_CEP.ToString().PadLeft(8, '0');

            end.UF = (TUf)Enum.Parse(typeof(TUf), entCte.Toma_SiglaUF);

            if (entCte.Toma_CodPais > 0)
                end.cPais = entCte.Toma_CodPais.ToString();

            if (!string.IsNullOrEmpty(entCte.Toma_NomePais))
                end.xPais = entCte.Toma_NomePais;

            return toma;
        }

        /// <summary>
        /// Total and receivable amounts are always sent with 2 decimals and a '.' separator; each
        /// component name is truncated to 15 characters on the entity item itself.
        /// </summary>
        internal TCTeOSInfCteVPrest CriarTag_TCTeOSInfCteVPrest(CTe entCte)
        {
            TCTeOSInfCteVPrest vPrest = new TCTeOSInfCteVPrest();

            vPrest.vTPrest = FormatHelper.ValorDecimalToString(entCte.PresServ_ValorTotal, _decimal2casas, '.');
            vPrest.vRec = FormatHelper.ValorDecimalToString(entCte.PresServ_ValorAReceber, _decimal2casas, '.');

            if (entCte.PresServ_ValorPrestacao.Count() > 0)
            {
                List<TCTeOSInfCteVPrestComp> list = new List<TCTeOSInfCteVPrestComp>();
                TCTeOSInfCteVPrestComp comp;
                foreach (CTeValorPrestacao item in entCte.PresServ_ValorPrestacao)
                {
                    comp = new TCTeOSInfCteVPrestComp();
                    if (item.Nome.Length > 15)
                        item.Nome = item.Nome.Substring(0, 15);
                    comp.xNome = item.Nome;
                    comp.vComp = FormatHelper.ValorDecimalToString(item.Valor, _decimal2casas, '.');
                    list.Add(comp);
                }
                vPrest.Comp = list.ToArray();
            }

            return vPrest;
        }

        /// <summary>
        /// Always builds the ICMS group. Total taxes and fiscal notes are sent only when present.
        /// ICMSUFFim and infTribFed may be null, and then they are left out.
        /// </summary>
        internal TCTeOSInfCteImp CriarTag_TCTeOSInfCteImp(CTe entCte)
        {
            TCTeOSInfCteImp imp = new TCTeOSInfCteImp();

            TImpOS iCMS = imp.ICMS = new TImpOS();
            iCMS.Item = CriarTag_ICMS(entCte);

            if (entCte.Imp_ValorTotalTributos > 0)
                imp.vTotTrib = FormatHelper.ValorDecimalToString(entCte.Imp_ValorTotalTributos, _decimal2casas, '.');

            if (!string.IsNullOrEmpty(entCte.Imp_InformacoesAdicionaisFisco))
                imp.infAdFisco = entCte.Imp_InformacoesAdicionaisFisco;

            imp.ICMSUFFim = CriarTag_TCTeOSInfCteImpICMSUFFim(entCte);

            imp.infTribFed = CriarTag_TCTeOSInfCteImpInfTribFed(entCte);

            return imp;
        }

        /// <summary>
        /// Picks the ICMS variant. A Simples Nacional emitter always gets CST 90 with indSN 1, and
        /// every other ICMS value is ignored. Otherwise the choice is made from the CST, and an
        /// unrecognised CST returns null.
        /// </summary>
        private object CriarTag_ICMS(CTe entCte)
        {
            if (entCte.Icms_OptanteSimplesNacional)
            {
                TImpOSICMSSN iCMS = new TImpOSICMSSN();

                iCMS.CST = TImpOSICMSSNCST.Item90;

                iCMS.indSN = TImpOSICMSSNIndSN.Item1;

                return iCMS;
            }
            else
            {
                // PadRight keeps a two-digit CST as it is and turns a one-digit value into two:
                // "4" becomes "40".
                string CST = entCte.Icms_CST.ToString().PadRight(2, '0');
                // Computed once for all branches. Exemption data is sent only when the amount is
                // above zero and a benefit code is present.
                bool enviaICMSDesonerado = EnviaICMSDesonerado(entCte.Icms_Desonerado, entCte.Icms_CodigoBeneficiario);

                switch (CST)
                {
                    case "00":
                        TImpOSICMS00 iCMS00 = new TImpOSICMS00();
                        iCMS00.CST = TImpOSICMS00CST.Item00;
                        iCMS00.vBC = FormatHelper.ValorDecimalToString(entCte.Icms_ValorBaseCalculo, _decimal2casas, '.');
                        iCMS00.pICMS = FormatHelper.ValorDecimalToString(entCte.Icms_Aliquota, _decimal2casas, '.');
                        iCMS00.vICMS = FormatHelper.ValorDecimalToString(entCte.Icms_Valor, _decimal2casas, '.');
                        return iCMS00;

                    case "40":
                        // CSTs 40, 41 and 51 share the TImpOSICMS45 type and differ only in the
                        // CST member set.
                        TImpOSICMS45 iCMS40 = new TImpOSICMS45();
                        iCMS40.CST = TImpOSICMS45CST.Item40;

                        if (enviaICMSDesonerado)
                        {
                            iCMS40.vICMSDeson = FormatHelper.ValorDecimalToString(entCte.Icms_Desonerado, _decimal2casas, '.');
                            iCMS40.cBenef = entCte.Icms_CodigoBeneficiario;
                        }

                        return iCMS40;

                    case "41":
                        TImpOSICMS45 iCMS41 = new TImpOSICMS45();
                        iCMS41.CST = TImpOSICMS45CST.Item41;

                        if (enviaICMSDesonerado)
                        {
                            iCMS41.vICMSDeson = FormatHelper.ValorDecimalToString(entCte.Icms_Desonerado, _decimal2casas, '.');
                            iCMS41.cBenef = entCte.Icms_CodigoBeneficiario;
                        }

                        return iCMS41;

                    case "51":
                        TImpOSICMS45 iCMS51 = new TImpOSICMS45();
                        iCMS51.CST = TImpOSICMS45CST.Item51;

                        if (enviaICMSDesonerado)
                        {
                            iCMS51.vICMSDeson = FormatHelper.ValorDecimalToString(entCte.Icms_Desonerado, _decimal2casas, '.');
                            iCMS51.cBenef = entCte.Icms_CodigoBeneficiario;
                        }

                        return iCMS51;

                    case "90":
                        // CST 90 uses the other-UF variant when the emitter and sender UFs differ.
                        // For example, emitter "PR" with sender "SP" takes this branch, and equal
                        // UFs take the TImpOSICMS90 branch.
                        if (entCte.Emit_SiglaUF != entCte.Rem_SiglaUF)
                        {
                            TImpOSICMSOutraUF iCMS90UF = new TImpOSICMSOutraUF();
                            iCMS90UF.CST = TImpOSICMSOutraUFCST.Item90;

                            // A reduction percentage of zero or less leaves pRedBC out, and the
                            // same applies to the presumed credit vCred below.
                            if (entCte.Icms_PercRedBC > 0)
                                iCMS90UF.pRedBCOutraUF = FormatHelper.ValorDecimalToString(entCte.Icms_PercRedBC, _decimal2casas, '.');

                            iCMS90UF.vBCOutraUF = FormatHelper.ValorDecimalToString(entCte.Icms_ValorBaseCalculo, _decimal2casas, '.');
                            iCMS90UF.pICMSOutraUF = FormatHelper.ValorDecimalToString(entCte.Icms_Aliquota, _decimal2casas, '.');
                            iCMS90UF.vICMSOutraUF = FormatHelper.ValorDecimalToString(entCte.Icms_Valor, _decimal2casas, '.');

                            if (enviaICMSDesonerado)
                            {
                                iCMS90UF.vICMSDeson = FormatHelper.ValorDecimalToString(entCte.Icms_Desonerado, _decimal2casas, '.');
                                iCMS90UF.cBenef = entCte.Icms_CodigoBeneficiario;
                            }

                            return iCMS90UF;
                        }
                        else
                        {
                            TImpOSICMS90 iCMS90 = new TImpOSICMS90();
                            iCMS90.CST = TImpOSICMS90CST.Item90;

                            if (entCte.Icms_PercRedBC > 0)
                                iCMS90.pRedBC = FormatHelper.ValorDecimalToString(entCte.Icms_PercRedBC, _decimal2casas, '.');

                            iCMS90.vBC = FormatHelper.ValorDecimalToString(entCte.Icms_ValorBaseCalculo, _decimal2casas, '.');
                            iCMS90.pICMS = FormatHelper.ValorDecimalToString(entCte.Icms_Aliquota, _decimal2casas, '.');
                            iCMS90.vICMS = FormatHelper.ValorDecimalToString(entCte.Icms_Valor, _decimal2casas, '.');

                            if (enviaICMSDesonerado)
                            {
                                iCMS90.vICMSDeson = FormatHelper.ValorDecimalToString(entCte.Icms_Desonerado, _decimal2casas, '.');
                                iCMS90.cBenef = entCte.Icms_CodigoBeneficiario;
                            }

                            if (entCte.Icms_ValorCredOutorgado > 0)
                                iCMS90.vCred = FormatHelper.ValorDecimalToString(entCte.Icms_ValorCredOutorgado, _decimal2casas, '.');

                            return iCMS90;
                        }
                }

                return null;
            }
        }

        /// <summary>
        /// True only for a positive amount together with a non-blank code. Zero with a code, or an
        /// amount with only spaces as the code, both give false.
        /// </summary>
        private bool EnviaICMSDesonerado(decimal valor, string codigo)
        {
            if (valor > decimal.Zero && !string.IsNullOrWhiteSpace(codigo))
                return true;
            else
                return false;
        }

        /// <summary>
        /// Sent only for a final consumer in another UF that is not "EX". For example, emitter "SP"
        /// and destination "RJ" are included, while "SP" to "SP" or "SP" to "EX" return null.
        /// </summary>
        private TCTeOSInfCteImpICMSUFFim CriarTag_TCTeOSInfCteImpICMSUFFim(CTe entCte)
        {
            if (
                (entCte.Dest_ConsumidorFinal)
                && (entCte.Emit_SiglaUF != entCte.Dest_SiglaUF)
                && (entCte.Dest_SiglaUF != "EX")
            )
            {
                TCTeOSInfCteImpICMSUFFim iCMSUFFim = new TCTeOSInfCteImpICMSUFFim();

                iCMSUFFim.vBCUFFim = FormatHelper.ValorDecimalToString(entCte.IcmsCons_ValorBaseCalculo_UFTermino, _decimal2casas, '.');
                iCMSUFFim.pFCPUFFim = FormatHelper.ValorDecimalToString(entCte.IcmsCons_PercentualFCP_UFTermino, _decimal2casas, '.');
                iCMSUFFim.pICMSUFFim = FormatHelper.ValorDecimalToString(entCte.IcmsCons_AliquotaInterna_UFTermino, _decimal2casas, '.');
                iCMSUFFim.pICMSInter = FormatHelper.ValorDecimalToString(entCte.IcmsCons_AliquotaInterestadual, _decimal2casas, '.');
                iCMSUFFim.vFCPUFFim = FormatHelper.ValorDecimalToString(entCte.IcmsCons_ValorFCP_UFTermino, _decimal2casas, '.');
                iCMSUFFim.vICMSUFFim = FormatHelper.ValorDecimalToString(entCte.IcmsCons_Valor_UFTermino, _decimal2casas, '.');
                iCMSUFFim.vICMSUFIni = FormatHelper.ValorDecimalToString(entCte.IcmsCons_Valor_UFInicio, _decimal2casas, '.');

                return iCMSUFFim;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Returns null only when all five federal amounts are zero and the taker has no CNPJ.
        /// Positive amounts are sent, and zero amounts are left out, except vINSS.
        /// </summary>
        private TCTeOSInfCteImpInfTribFed CriarTag_TCTeOSInfCteImpInfTribFed(CTe entCte)
        {
            if (
                    (entCte.OS_Icms_ValorPis == 0)
                    && (entCte.OS_Icms_ValorCofins == 0)
                    && (entCte.OS_Icms_ValorIR == 0)
                    && (entCte.OS_Icms_ValorINSS == 0)
                    && (entCte.OS_Icms_ValorCSLL == 0)
                    && (string.IsNullOrEmpty(entCte.Toma_CNPJ))
                )
                return null;

            TCTeOSInfCteImpInfTribFed federal = new TCTeOSInfCteImpInfTribFed();

            if (entCte.OS_Icms_ValorPis > 0)
                federal.vPIS = FormatHelper.ValorDecimalToString(entCte.OS_Icms_ValorPis, _decimal2casas, '.');

            if (entCte.OS_Icms_ValorCofins > 0)
                federal.vCOFINS = FormatHelper.ValorDecimalToString(entCte.OS_Icms_ValorCofins, _decimal2casas, '.');

            if (entCte.OS_Icms_ValorIR > 0)
                federal.vIR = FormatHelper.ValorDecimalToString(entCte.OS_Icms_ValorIR, _decimal2casas, '.');

            // A taker with a CNPJ always gets vINSS, so an INSS of zero is sent as the formatted
            // zero value.
            if (entCte.OS_Icms_ValorINSS > 0 || !string.IsNullOrEmpty(entCte.Toma_CNPJ))
                federal.vINSS = FormatHelper.ValorDecimalToString(entCte.OS_Icms_ValorINSS, _decimal2casas, '.');

            if (entCte.OS_Icms_ValorCSLL > 0)
                federal.vCSLL = FormatHelper.ValorDecimalToString(entCte.OS_Icms_ValorCSLL, _decimal2casas, '.');

            return federal;
        }

        /// <summary>
        /// Wraps the normal-CT-e group in a one-element object array, because the schema exposes
        /// this position as a choice item.
        /// </summary>
        private object[] CriarTag_Informacoes(CTe entCte)
        {
            TCTeOSInfCteInfCTeNorm inf = new TCTeOSInfCteInfCTeNorm();

            inf.infServico = CriarTag_TCTeOSInfCteInfCTeNormInfServico(entCte);

            inf.infDocRef = CriarTag_TCTeOSInfCteInfCTeNormInfDocRef(entCte);

            inf.seg = CriarTag_TCTeOSInfCteInfCTeNormSeg(entCte);

            inf.infModal = CriarTag_TCTeOSInfCteInfCTeNormInfModal(entCte);

            List<TCTeOSInfCteInfCTeNorm> norm = new List<TCTeOSInfCteInfCTeNorm>();
            norm.Add(inf);

            return norm.ToArray();
        }

        /// <summary>
        /// The service description is truncated to 30 characters in the entity. infQ is created
        /// only for a positive quantity, which is formatted with 4 decimals.
        /// </summary>
        private TCTeOSInfCteInfCTeNormInfServico CriarTag_TCTeOSInfCteInfCTeNormInfServico(CTe entCte)
        {
            TCTeOSInfCteInfCTeNormInfServico infServico = new TCTeOSInfCteInfCTeNormInfServico();

            if (entCte.OS_InfNorm_DescricaoServico.Length > 30)
                entCte.OS_InfNorm_DescricaoServico = entCte.OS_InfNorm_DescricaoServico.Substring(0, 30);
            infServico.xDescServ = entCte.OS_InfNorm_DescricaoServico;

            if (entCte.OS_InfNorm_Quantidade > 0)
            {
                TCTeOSInfCteInfCTeNormInfServicoInfQ infQ = infServico.infQ = new TCTeOSInfCteInfCTeNormInfServicoInfQ();

                infQ.qCarga = FormatHelper.ValorDecimalToString(entCte.OS_InfNorm_Quantidade, _decimal4casas, '.');
            }

            return infServico;
        }

        /// <summary>
        /// Each referenced document uses two parallel lists that must stay aligned index by index,
        /// because the serializer pairs Items[i] with ItemsElementName[i]. The order is nDoc, the
        /// optional serie and subserie, dEmi, and then vDoc when the value is positive.
        /// </summary>
        private TCTeOSInfCteInfCTeNormInfDocRef[] CriarTag_TCTeOSInfCteInfCTeNormInfDocRef(CTe entCte)
        {
            if (entCte.OS_InfNorm_DocRef.Count == 0)
                return null;

            List<TCTeOSInfCteInfCTeNormInfDocRef> listaDocRef = new List<TCTeOSInfCteInfCTeNormInfDocRef>();
            TCTeOSInfCteInfCTeNormInfDocRef infDocRef;

            foreach (CTeOSDocumentosReferenciados docRef in entCte.OS_InfNorm_DocRef)
            {
                infDocRef = new TCTeOSInfCteInfCTeNormInfDocRef();

                IList<string> item = new List<string>();
                IList<ItemsChoiceType> itemElementName = new List<ItemsChoiceType>();

                item.Add(docRef.Numero.ToString());
                itemElementName.Add(ItemsChoiceType.nDoc);
                if (!string.IsNullOrEmpty(docRef.Serie))
                {
                    item.Add(docRef.Serie);
                    itemElementName.Add(ItemsChoiceType.serie);
                }
                if (!string.IsNullOrEmpty(docRef.SubSerie))
                {
                    item.Add(docRef.SubSerie);
                    itemElementName.Add(ItemsChoiceType.subserie);
                }

                // The emission date of a referenced document is sent as date only, with no time
                // and no offset.
                item.Add(docRef.DataEmissao.ToString("yyyy-MM-dd"));
                itemElementName.Add(ItemsChoiceType.dEmi);

                if (docRef.ValorTransportado > 0)
                {
                    item.Add(FormatHelper.ValorDecimalToString(docRef.ValorTransportado, _decimal2casas, '.').ToString());
                    itemElementName.Add(ItemsChoiceType.vDoc);
                }


                infDocRef.Items = item.ToArray();
                infDocRef.ItemsElementName = itemElementName.ToArray();

                listaDocRef.Add(infDocRef);
            }

            return listaDocRef.ToArray();
        }

        /// <summary>
        /// Returns null for no insurance entries. Each entry needs a responsible party that maps to
        /// an enum member by its integer value, and insurer and policy are truncated to 30 and 20
        /// characters.
        /// </summary>
        private TCTeOSInfCteInfCTeNormSeg[] CriarTag_TCTeOSInfCteInfCTeNormSeg(CTe entCte)
        {
            if (entCte.OS_InfNorm_SeguroCarga.Count == 0)
                return null;

            List<TCTeOSInfCteInfCTeNormSeg> listSeg = new List<TCTeOSInfCteInfCTeNormSeg>();

            TCTeOSInfCteInfCTeNormSeg seg;
            foreach (CTeOSSeguroCarga item in entCte.OS_InfNorm_SeguroCarga)
            {
                seg = new TCTeOSInfCteInfCTeNormSeg();

                // The enum value is turned into its integer before building the name, so a value
                // of 4 gives "Item4".
                var indRespSeg = string.Format("Item{0}", (int)item.ResponsavelSeguro);
                if (!Enum.IsDefined(typeof(TCTeOSInfCteInfCTeNormSegRespSeg), indRespSeg))
                    throw new Exception("Responsável pelo seguro é invalido! Informe 4 - Emitente do CTe ou 5 - Tomador do Serviço.");

                seg.respSeg = (TCTeOSInfCteInfCTeNormSegRespSeg)Enum.Parse(typeof(TCTeOSInfCteInfCTeNormSegRespSeg), indRespSeg);

                if (!string.IsNullOrEmpty(item.NomeSeguradora))
                {
                    if (item.NomeSeguradora.Length > 30)
                        item.NomeSeguradora = item.NomeSeguradora.Substring(0, 30);
                    seg.xSeg = item.NomeSeguradora;
                }
                if (!string.IsNullOrEmpty(item.NumeroApolice))
                {
                    if (item.NumeroApolice.Length > 20)
                        item.NumeroApolice = item.NumeroApolice.Substring(0, 20);
                    seg.nApol = item.NumeroApolice;
                }

                listSeg.Add(seg);
            }

            return listSeg.ToArray();
        }

        /// <summary>
        /// With no road-modal data the element is left out; otherwise versaoModal is fixed at
        /// "4.00" and the road group is inserted as raw XML.
        /// </summary>
        private TCTeOSInfCteInfCTeNormInfModal CriarTag_TCTeOSInfCteInfCTeNormInfModal(CTe entCte)
        {
            if (entCte.ModalRodoviarioOS == null)
                return null;

            TCTeOSInfCteInfCTeNormInfModal modal = new TCTeOSInfCteInfCTeNormInfModal();

            if (entCte.ModalRodoviarioOS != null)
            {
                modal.versaoModal = "4.00";
                modal.Any = CriarTag_ModalRodoviarioOS(entCte.ModalRodoviarioOS, entCte);
            }
            return modal;
        }

        /// <summary>
        /// Serializes the road group on its own and returns its root element for the Any field of
        /// infModal. TAF, padded to 12 digits, is used before the state registration number, padded
        /// to 25; with neither, no item is set.
        /// </summary>
        private XmlElement CriarTag_ModalRodoviarioOS(CTeOSRodo cteOSRodo, CTe entCte)
        {
            rodoOS rodo = new rodoOS();

            if (!string.IsNullOrEmpty(cteOSRodo.TAF))
            {
                rodo.Item = cteOSRodo.TAF.ToString().PadLeft(12, '0');
                rodo.ItemElementName = Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.ItemChoiceType.TAF;
            }
            else if (!string.IsNullOrEmpty(cteOSRodo.NumeroRegistroEstadual))
            {
                rodo.Item = cteOSRodo.NumeroRegistroEstadual.ToString().PadLeft(25, '0');
                rodo.ItemElementName = Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.ItemChoiceType.NroRegEstadual;
            }

            rodo.veic = CriarTag_rodoOSVeic(cteOSRodo);

            rodo.infFretamento = CriarTag_rodoOSFretamento(cteOSRodo, entCte);

            XmlDocument outputXML = rodo.Serializar<rodoOS>("http://www.portalfiscal.inf.br/cte");

            return outputXML.DocumentElement;
        }

        /// <summary>
        /// Returns null for charter type 0. Type 1 maps to Item1 and also gets a trip time; every
        /// other nonzero value maps to Item2 with no time.
        /// </summary>
        private rodoOSInfFretamento CriarTag_rodoOSFretamento(CTeOSRodo cteOSRodo, CTe entCte)
        {
            if (cteOSRodo.Fret_TipoFretamento == 0)
                return null;

            rodoOSInfFretamento infFretamento = new rodoOSInfFretamento();

            rodoOSInfFretamentoTpFretamento tpFrete;
            if (cteOSRodo.Fret_TipoFretamento == 1)
                tpFrete = rodoOSInfFretamentoTpFretamento.Item1;
            else
                tpFrete = rodoOSInfFretamentoTpFretamento.Item2;

            if (!Enum.IsDefined(typeof(rodoOSInfFretamentoTpFretamento), tpFrete))
                throw new Exception("Tipo de Fretamento é inválido.");
            infFretamento.tpFretamento = tpFrete;

            if (cteOSRodo.Fret_TipoFretamento == 1)
            {
                var dataViagem = cteOSRodo.Fret_DataHoraViagem;
                if (entCte.FusoHorarioHorasVariacao != 0)
                    dataViagem = dataViagem.AddHours(entCte.FusoHorarioHorasVariacao);
                // Uses the same time shift and the same forced "-" offset as dhEmi, so FusoHorario
                // "03:00" also gives a negative offset here.
                infFretamento.dhViagem = string.Format("{0}-{1}", dataViagem.ToString("yyyy-MM-ddTHH:mm:ss"), entCte.FusoHorario.Replace("-", string.Empty));
            }

            return infFretamento;
        }

        /// <summary>
        /// A vehicle is sent only when it has a plate, which is converted to upper case. The owner
        /// group is added only when there is a CPF or a CNPJ, and the licensing UF must be a valid
        /// upper-case abbreviation or this throws.
        /// </summary>
        private rodoOSVeic CriarTag_rodoOSVeic(CTeOSRodo cteOSRodo)
        {
            if (string.IsNullOrEmpty(cteOSRodo.Veic_placa))
                return null;

            rodoOSVeic rodoOSVeic = new rodoOSVeic();
            rodoOSVeic.placa = cteOSRodo.Veic_placa.ToUpper();

            if (!string.IsNullOrEmpty(cteOSRodo.Veic_Renavam))
                rodoOSVeic.RENAVAM = cteOSRodo.Veic_Renavam;

            if (!string.IsNullOrEmpty(cteOSRodo.VeicProp_CPF) || !string.IsNullOrEmpty(cteOSRodo.VeicProp_CNPJ))
                rodoOSVeic.prop = CriarTag_rodoOSVeicProp(cteOSRodo);
            if (!Enum.IsDefined(typeof(Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.TUf), cteOSRodo.Veic_SiglaUFLicenciamento.ToUpper()))
                throw new Exception("UF de licenciamento do veículo é inválida.");

            rodoOSVeic.UF = (Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.TUf)Enum.Parse(typeof(Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.TUf), cteOSRodo.Veic_SiglaUFLicenciamento.ToUpper());
            return rodoOSVeic;
        }

        /// <summary>
        /// CNPJ is used before CPF and TAF before the state registration; when neither TAF nor
        /// registration is present, Item1 stays unset. The company name is truncated to 60
        /// characters in the entity, and both UF and owner type must match enum members.
        /// </summary>
        private rodoOSVeicProp CriarTag_rodoOSVeicProp(CTeOSRodo cteOSRodo)
        {
            rodoOSVeicProp prop = new rodoOSVeicProp();

            if (!string.IsNullOrEmpty(cteOSRodo.VeicProp_CNPJ))
            {
                prop.Item = cteOSRodo.VeicProp_CNPJ.ToString().PadLeft(14, '0');
                prop.ItemElementName = Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.ItemChoiceType1.CNPJ;
            }
            else
            {
                prop.Item = cteOSRodo.VeicProp_CPF.ToString().PadLeft(11, '0');
                prop.ItemElementName = Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.ItemChoiceType1.CPF;
            }

            if (!string.IsNullOrEmpty(cteOSRodo.VeicProp_TAF))
            {
                prop.Item1 = cteOSRodo.VeicProp_TAF;
                prop.Item1ElementName = Item1ChoiceType.TAF;
            }
            else if (!string.IsNullOrEmpty(cteOSRodo.VeicProp_NumeroRegistroEstadual))
            {
                prop.Item1 = cteOSRodo.VeicProp_NumeroRegistroEstadual;
                prop.Item1ElementName = Item1ChoiceType.NroRegEstadual;
            }

            if (cteOSRodo.VeicProp_RazaoSocial.Length > 60)
                cteOSRodo.VeicProp_RazaoSocial = cteOSRodo.VeicProp_RazaoSocial.Substring(0, 60);
            prop.xNome = cteOSRodo.VeicProp_RazaoSocial;

            prop.IE = cteOSRodo.VeicProp_InscricaoEstadual;

            if (!Enum.IsDefined(typeof(Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.TUf), cteOSRodo.VeicProp_SiglaUF.ToUpper()))
                throw new Exception("Sigla da UF não informada no veículo");

            Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.TUf type = (Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.TUf)Enum.Parse(typeof(Jalritor.CT_e.Schemas.leiauteCTeRodoOS_v3_00.TUf), cteOSRodo.VeicProp_SiglaUF.ToUpper());
            prop.UF = type;

            // The owner type is turned into its integer, so 2 gives "Item2". Values with no
            // matching member throw with a message that lists the accepted ones.
            var tpProp = string.Format("Item{0}", (int)cteOSRodo.VeicProp_TipoProprietario);
            if (!Enum.IsDefined(typeof(rodoOSVeicPropTpProp), tpProp))
                throw new Exception("Tipo do proprietário é inválido. Informe 0 - TAC Agregado, 1 - TAC Independente ou 2 - Outros");
            prop.tpProp = (rodoOSVeicPropTpProp)Enum.Parse(typeof(rodoOSVeicPropTpProp), tpProp);

            return prop;
        }

        /// <summary>
        /// Returns null when there is nobody authorised to download. For each entry, a non-empty
        /// CNPJ padded to 14 digits is used before a CPF padded to 11.
        /// </summary>
        internal TCTeOSInfCteAutXML[] CriarTag_TCTeOSInfCteAutXML(CTe entCte)
        {
            if (entCte.Down_Autorizados.Count == 0)
                return null;

            List<TCTeOSInfCteAutXML> listaAut = new List<TCTeOSInfCteAutXML>();
            TCTeOSInfCteAutXML aut;
            foreach (CTeAutorizadosDownload autDownload in entCte.Down_Autorizados)
            {
                aut = new TCTeOSInfCteAutXML();

                if (!string.IsNullOrEmpty(autDownload.CNPJ))
                {
                    aut.Item = autDownload.CNPJ.ToString().PadLeft(14, '0');
                    aut.ItemElementName = ItemChoiceType1.CnpjTaxId;
                }
                else
                {
                    aut.Item = autDownload.CPF.ToString().PadLeft(11, '0');
                    aut.ItemElementName = ItemChoiceType1.CPF;
                }

                listaAut.Add(aut);
            }

            return listaAut.ToArray();
        }

        /// <summary>
        /// Contact fields always come from ResponsavelTecnico. idCSRT and hashCSRT are sent only
        /// when its csrt value is not empty.
        /// </summary>
        internal TRespTec CriarTag_TinfRespTec(CTe entCte)
        {
            TRespTec infpRespTec = new TRespTec();
            ResponsavelTecnico respTecnico = new ResponsavelTecnico(entCte);
            infpRespTec.CNPJ = respTecnico.cnpj;
            infpRespTec.xContato = respTecnico.contato;
            infpRespTec.email = respTecnico.email;
            infpRespTec.fone = respTecnico.fone;

            if (!string.IsNullOrEmpty(respTecnico.csrt))
            {
                infpRespTec.idCSRT = respTecnico.idCSRT;
                infpRespTec.hashCSRT = respTecnico.hashCSRT;
            }

            return infpRespTec;
        }

        /// <summary>
        /// Builds the supplementary group that holds only the QR code value computed from the
        /// entity and the certificate.
        /// </summary>
        private TCTeOSInfCTeSupl CriarTag_TMDFeInfMDFeSupl(CTe entCte, X509Certificate2 certificado)
        {
            TCTeOSInfCTeSupl infCTeSupl = new TCTeOSInfCTeSupl();

            QRCodeHelper helper = new QRCodeHelper();

            var qrCode = helper.CalcularValorQRCode(entCte, certificado);

            infCTeSupl.qrCodCTe = qrCode;

            return infCTeSupl;
        }
    }
}
