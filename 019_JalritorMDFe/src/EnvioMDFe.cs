/*
 * Builds, signs, validates and transmits an MDF-e manifest for road transport, then records the
 * authority's reply on the same MDFe entity. TransferirMDFe drives this path. GerarMDFe fills the
 * generated schema classes from the entity through the CriarTag_* builders, computes the access
 * key, serializes and signs. CriarEnvelopeSincrono wraps the result in a SOAP template twice: once
 * as plain XML for schema validation and saving, and once GZip-compressed for transmission.
 * ProcessarRetornoSincrono then reads cStat, xMotivo, the protocol and the receipt time from the
 * reply. The entity is both input and output: the key, check digit, numeric code, QR code, status
 * fields and XML texts are written back into it. Invalid input raises exceptions with Portuguese
 * messages, and the public methods turn any exception into the Motivo text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;
using Jalritor.MDF_e.Entidade;
using Jalritor.MDF_e.Schemas.leiauteEnvioMDFe_v3_00;
using Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00;
using Jalritor.MDF_e.UtilMDFe;
using TUf = Jalritor.MDF_e.Schemas.leiauteEnvioMDFe_v3_00.TUf;
using ItemChoiceType = Jalritor.MDF_e.Schemas.leiauteEnvioMDFe_v3_00.ItemChoiceType;
using ItemChoiceType1 = Jalritor.MDF_e.Schemas.leiauteEnvioMDFe_v3_00.ItemChoiceType1;
using ItemsChoiceType = Jalritor.MDF_e.Schemas.leiauteEnvioMDFe_v3_00.ItemsChoiceType;
using ItemsChoiceType1 = Jalritor.MDF_e.Schemas.leiauteEnvioMDFe_v3_00.ItemsChoiceType1;
using ItemChoiceType2 = Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.ItemChoiceType2;
using ItemChoiceType3 = Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.ItemChoiceType3;
using ItemChoiceType4 = Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.ItemChoiceType4;

namespace Jalritor.MDF_e
{
    /// <summary>
    /// Holds no instance state beyond the decimal-place constants. Every call builds its XML
    /// documents and helper objects afresh, so one instance can process several manifests in
    /// sequence.
    /// </summary>
    public class EnvioMDFe
    {
        /// <summary>
        /// Decimal-place counts handed to ValidarCampo.ValidarCampoDecimal; in this class the
        /// totals group uses 2 for vCarga and 4 for qCarga.
        /// </summary>
        const Int32 _decimal2casas = 2;
        const Int32 _decimal3casas = 3;
        const Int32 _decimal4casas = 4;
        const Int32 _decimal8casas = 8;

        #region Métodos Públicos
        /// <summary>
        /// Transferi (Envia) um documento fiscal de MDF-e para a SEFAZ.
        /// </summary>
        /// <param name="mdfe">MDFe</param>
        /// <param name="certificado">Certificado digital</param>
        /// <returns></returns>
        public MDFe TransferirMDFe(MDFe mdfe, X509Certificate2 certificado)
        {
            // Any exception lands in the catch below, whether from key building, enum checks,
            // validation, saving or transmission. The caller then gets the entity back with Motivo
            // set instead of an exception. Situacao and cStat keep their earlier values unless
            // ProcessarRetornoSincrono had already written them.
            try
            {
                // Busca a URL
                string url = WebServiceURL.DefineURLRecepcao(mdfe);

                // Patch do arquivo
                Patch_Arquivos patch = new Patch_Arquivos(mdfe.Ide_DataHoraEmissao);

                // This call writes to the entity before any XML leaves: Ide_CodNumericoChaveAcesso
                // (when it was zero), Ide_DigitoVerificador, Ide_ChaveAcessoMDFe and
                // InfoSup_QrCode. Those values stay set even if a later step fails. The returned
                // document is the serialized lot object with the signed MDFe inside.
                XmlDocument xmlMDFe = GerarMDFe(mdfe, certificado);

                // Envelopa o XML do MDFe
                XmlDocument xmlEnvioSincrono = CriarEnvelopeSincrono(xmlMDFe, mdfe.Ide_CodUFEmitente.ToString(), true);

                //Valida o Xml antes de realizar o envio
                ValidarXml.ValidarXMLEnvio(xmlEnvioSincrono);
                // Both validations run on the uncompressed envelope built just above, because the
                // envelope actually transmitted carries the MDFe as compressed text and has no XML
                // content to check. If either validation throws, nothing is saved or sent.
                ValidarXml.ValidarXMLModalRodoviario(xmlEnvioSincrono);

                // The file saved is the plain-XML envelope. It is named from the access key that
                // GerarMDFe stored on the entity and placed in the MDFe_Envio folder of the
                // Patch_Arquivos built from the emission date. XmlEnvio receives whatever
                // SalvarXML returns.
                XmlHelper xmlHelper = new XmlHelper();
                #region xml envio sem compressao
                //Salva o XML no caminho das MDFe's
                mdfe.XmlEnvio = xmlHelper.SalvarXML(
                                                xmlEnvioSincrono,
                                                mdfe.Ide_ChaveAcessoMDFe,
                                                patch.MDFe_Envio,
                                                Tipo_Prefixo_Arquivo_MDFE.env_);
                #endregion

                // Rebuilt from the same signed document with modoXML false, so the MDFe element
                // goes into mdfeDadosMsg as compressed text. This is the envelope actually
                // transmitted and later handed to ProcessarRetornoSincrono.
                xmlEnvioSincrono = CriarEnvelopeSincrono(xmlMDFe, mdfe.Ide_CodUFEmitente.ToString(), false);

                // The url passed in was chosen by WebServiceURL.DefineURLRecepcao before any XML
                // was built; the final null argument means the transmitter is given no folder.
                Transmissao transmissor = new Transmissao();
                // Ajuste conforme CT-e não usar pasta
                XmlDocument xmlRetornoSincrono = transmissor.TransmitirMDFe(xmlEnvioSincrono, certificado, url, null);

                #region salvar retorno
                // The whole reply is kept even when it is a rejection, so callers can still
                // inspect it after ProcessarRetornoSincrono has reduced it to cStat, Protocolo,
                // Situacao and Motivo.
                mdfe.XmlRetConsulta = xmlRetornoSincrono.InnerXml;
                #endregion

                ProcessarRetornoSincrono(mdfe, xmlEnvioSincrono, xmlRetornoSincrono);
            }
            catch (Exception e)
            {
                // Only Motivo is overwritten. For example, a throw with "Tipo do rodado inválido!"
                // leaves Motivo as "Erro: Tipo do rodado inválido!".
                mdfe.Motivo = string.Format("Erro: {0}", e.Message);
            }

            return mdfe;
        }

        /// <summary>
        /// Builds and signs the MDF-e and wraps it in the non-synchronous envelope, without
        /// validating, saving or transmitting; the envelope text goes to XmlEnvio. It shares
        /// GerarMDFe with TransferirMDFe, so the key, check digit, numeric code and QR code are
        /// written to the entity here as well. Errors are reported through Motivo in the same way.
        /// </summary>
        public MDFe GerarXMLEnvio(MDFe mdfe, X509Certificate2 certificado)
        {
            try
            {
                // Cria o XML
                XmlDocument xmlNFe = GerarMDFe(mdfe, certificado);
                // CriarEnvelope embeds the whole serialized document, lot wrapper included, as
                // XML, while the synchronous envelope carries only the MDFe element. It also
                // removes the first child node from xmlNFe itself.
                XmlDocument xmlEnvio = CriarEnvelope(xmlNFe, mdfe.Ide_CodUFEmitente.ToString());
                mdfe.XmlEnvio = xmlEnvio.InnerXml;
            }
            catch (Exception e)
            {
                mdfe.Motivo = "Erro: " + e.Message;
            }

            return mdfe;
        }
        #endregion

        #region Métodos Privados
        /// <summary>
        /// Reads the synchronous reply into the entity in two stages. First the top-level cStat and
        /// xMotivo: "100" gives Autorizado and anything else gives Rejeitado. If a protMDFe group
        /// exists, its nProt, dhRecbto, cStat and xMotivo then override those values: "100" gives
        /// Autorizado and anything else gives Processado. Without protMDFe, Protocolo ends up null.
        /// </summary>
        private void ProcessarRetornoSincrono(MDFe mdfe, XmlDocument xmlEnvio, System.Xml.XmlDocument xmlRetorno)
        {
            // Matches come back in document order, so [0] is the first cStat anywhere in the
            // reply. An absent tag leaves the empty string, which never equals "100".
            string cStat = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string xMotivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            int situacao = (int)Tipo_Situacao_MDFe.Rejeitado; // Rejeitada
            if (cStat.Equals("100")) // Autorizada
                situacao = (int)Tipo_Situacao_MDFe.Autorizado;

            var doc = new XmlDocument();
            string protocoloAuthMDFe = null;
            String dhRecbto = null;

            if (xmlRetorno.GetElementsByTagName("protMDFe").Count > 0)
            {
                XmlNode xmlProtMDFe = xmlRetorno.GetElementsByTagName("protMDFe")[0];
                // Parsing protMDFe's inner XML into a separate document scopes the lookups below
                // to the protocol group, so they cannot match the outer cStat or xMotivo read
                // earlier.
                doc.LoadXml(xmlProtMDFe.InnerXml);

                // nProt stays null when absent, which also blocks the distribution step below even
                // when cStat is "100".
                if (doc.GetElementsByTagName("nProt").Count > 0)
                    protocoloAuthMDFe = doc.GetElementsByTagName("nProt")[0].InnerText;

                if (doc.GetElementsByTagName("dhRecbto").Count > 0)
                    dhRecbto = doc.GetElementsByTagName("dhRecbto")[0].InnerText;

                if (doc.GetElementsByTagName("cStat").Count > 0)
                    cStat = doc.GetElementsByTagName("cStat")[0].InnerText;

                // Inside a protocol group only "100" counts as authorized. Any other value becomes
                // Processado, not Rejeitado, which differs from the case without protMDFe.
                if (cStat.Equals("100")) // Autorizada
                    situacao = (int)Tipo_Situacao_MDFe.Autorizado;
                else
                    situacao = (int)Tipo_Situacao_MDFe.Processado;

                if (doc.GetElementsByTagName("xMotivo").Count > 0)
                    xMotivo = doc.GetElementsByTagName("xMotivo")[0].InnerText;
            }

            // Motivo always takes the form "cStat - xMotivo". With neither tag present it is just
            // " - ".
            string cMDF_e_StatusDescricao = string.Format("{0} - {1}", cStat, xMotivo);
            mdfe.cStat = cStat;
            mdfe.Protocolo = protocoloAuthMDFe;
            mdfe.Situacao = situacao;
            mdfe.Motivo = cMDF_e_StatusDescricao;
            
            DateTime dtRecibbh;
            // A missing or unparseable dhRecbto falls back to the local current time; TryParse
            // returns false for null. So DataHoraAutorizacao is always filled, even for
            // rejections.
            if (!DateTime.TryParse(dhRecbto, out dtRecibbh))
                dtRecibbh = DateTime.Now;

            // The receipt time is stored as text through FormatHelper, with hours, minutes and
            // seconds.
            mdfe.DataHoraAutorizacao = FormatHelper.DataHora(dtRecibbh, FormatHelper.FormatHoraMinuto.HoraMinutoSegundo);

            #region Processo Start 2
                // Caso a operação tenha ocorrido com sucesso
                if (situacao == (int)Tipo_Situacao_MDFe.Autorizado && !string.IsNullOrEmpty(protocoloAuthMDFe))
                {
                    // Distribution runs only for an authorized result that also has a protocol
                    // number. It runs inside TransferirMDFe's try block, so an exception here
                    // becomes an "Erro:" Motivo that replaces the status text just written.
                    DistribuicaoMDFe distribuicao = new DistribuicaoMDFe();
                    distribuicao.ProcessarDocumentoParaDistribuicao(mdfe);                    
                }
            #endregion Processo Start 2
                       
        }

        /// <summary>
        /// Reads a lot-receipt reply. cStat, xMotivo and the receipt number nRec come from the
        /// first matching tags, and missing tags become empty strings. Here only "103" maps to
        /// Autorizado and every other value maps to Rejeitado; Protocolo and the receipt time are
        /// not touched.
        /// </summary>
        private void ProcessarRetorno(MDFe mdfe, System.Xml.XmlDocument xmlEnvio, System.Xml.XmlDocument xmlRetorno)
        {
            string cStat = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string xMotivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            string nRec = string.Empty;
            if (xmlRetorno.GetElementsByTagName("nRec").Count > 0)
                nRec = xmlRetorno.GetElementsByTagName("nRec")[0].InnerText;

            string cMDF_e_StatusDescricao = string.Format("{0} - {1}", cStat, xMotivo);

            mdfe.Motivo = cMDF_e_StatusDescricao;

            mdfe.nRec = nRec;

            if (cStat.Equals("103")) // Lote recebido com sucesso
            {
                mdfe.Situacao = (int)Tipo_Situacao_MDFe.Autorizado;
            }
            else
            {
                mdfe.Situacao = (int)Tipo_Situacao_MDFe.Rejeitado;
            }

            // Pegar o conteúdo do lote enviado
            string xmlSoapIn = null;
            // The lot content is the inner XML of mdfeDadosMsg, so XmlEnvio receives the embedded
            // document rather than the whole SOAP envelope. Without that tag, XmlEnvio keeps its
            // previous value.
            if (xmlEnvio.GetElementsByTagName("mdfeDadosMsg").Count > 0)
            {
                xmlSoapIn = xmlEnvio.GetElementsByTagName("mdfeDadosMsg")[0].InnerXml;
                mdfe.XmlEnvio = xmlSoapIn;
            }
        }

        /// <summary>
        /// Loads the non-synchronous SOAP template, writes codUF into its first cUF element and
        /// fills mdfeDadosMsg with the document given. The caller's xmlMDFe is changed in place,
        /// because its first child node is removed before copying.
        /// </summary>
        private XmlDocument CriarEnvelope(XmlDocument xmlMDFe, string codUF)
        {
            // An empty template is reported with this specific message instead of the XmlException
            // that LoadXml would raise on an empty string.
            if (SOAP_Envelopes.SOAP_Request_MdfeRecepcao_v3_00.ToCharArray().Count() == 0)
                throw new Exception("O envelope SOAP dd MDF-e de envio não foi localizado");

            XmlDocument xmlEnvioSoap = new XmlDocument();
            xmlEnvioSoap.LoadXml(SOAP_Envelopes.SOAP_Request_MdfeRecepcao_v3_00);

            //------------------------------------------
            // cUF
            //------------------------------------------
            if (xmlEnvioSoap.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode xCod = xmlEnvioSoap.GetElementsByTagName("cUF")[0];
                xCod.InnerText = codUF;
            }

            // Inclui no XML de envio, os MDF-e que serão enviados.
            if (xmlEnvioSoap.GetElementsByTagName("mdfeDadosMsg").Count > 0)
            {
                XmlNode xnRoot = xmlEnvioSoap.GetElementsByTagName("mdfeDadosMsg")[0];
                xmlMDFe.RemoveChild(xmlMDFe.FirstChild); // Remove a declaração do XML, interfere no envio
                // InnerXml replaces everything inside mdfeDadosMsg with the serialized text, which
                // includes the lot wrapper and the signed MDFe.
                xnRoot.InnerXml = xmlMDFe.InnerXml;
            }

            return xmlEnvioSoap;
        }

        /// <summary>
        /// Loads the synchronous template and fills cUF and mdfeDadosMsg. With modoXML true, the
        /// MDFe element is copied as child XML; this is the form validated and saved. With modoXML
        /// false, the GZip-compressed text of that element is placed as text content. Only the
        /// first MDFe element is used. A document without one makes the [0] lookup return null, and
        /// reading OuterXml then throws NullReferenceException.
        /// </summary>
        private XmlDocument CriarEnvelopeSincrono(XmlDocument xmlMDFe, string codUF, bool modoXML = true)
        {
            if (SOAP_Envelopes.SOAP_Request_MdfeRecepcaoSinc_v3_00.ToCharArray().Count() == 0)
                throw new Exception("O envelope SOAP dd MDF-e de envio não foi localizado");

            XmlDocument xmlEnvioSoap = new XmlDocument();
            xmlEnvioSoap.LoadXml(SOAP_Envelopes.SOAP_Request_MdfeRecepcaoSinc_v3_00);

            // Only the first cUF in the template is changed; a template without cUF is used as
            // loaded.
            if (xmlEnvioSoap.GetElementsByTagName("cUF").Count > 0)
                xmlEnvioSoap.GetElementsByTagName("cUF")[0].InnerText = codUF;

            // Inclui no XML de envio, os MDF-e que serão enviados.
            if (xmlEnvioSoap.GetElementsByTagName("mdfeDadosMsg").Count > 0)
            {
                XmlNode xnRoot = xmlEnvioSoap.GetElementsByTagName("mdfeDadosMsg")[0];

                if (!modoXML)
                {
                    string mdfeXMLString = xmlMDFe.GetElementsByTagName("MDFe")[0].OuterXml;
                    mdfeXMLString = new UtilMDFe.XmlHelper().CompressGZip(mdfeXMLString);
                    // InnerText escapes the string, so the compressed payload is carried as
                    // character data and not parsed as markup.
                    xnRoot.InnerText = mdfeXMLString;
                }
                else
                {
                    XmlNode mdfe = xmlMDFe.GetElementsByTagName("MDFe")[0];
                    // OuterXml carries the MDFe element with its appended Signature child, so the
                    // signature travels inside the envelope. The lot wrapper and the XML
                    // declaration are left out.
                    xnRoot.InnerXml = mdfe.OuterXml;
                }
            }

            return xmlEnvioSoap;
        }

        /// <summary>
        /// The order of steps matters here. The access key and check digit are computed and written
        /// to the entity before CriarTag_TMDFeInfMDFeIde reads them back into cMDF and cDV. The QR
        /// code is built only after the key exists. Signing happens after serialization and
        /// AjustarXML, so the signature covers the final text. Each builder can throw on an invalid
        /// value, which aborts generation before anything is serialized.
        /// </summary>
        private XmlDocument GerarMDFe(MDFe entMdfe, X509Certificate2 certificado)
        {
            // Objeto principal da geração do MDF-e
            TEnviMDFe mdfeEnvio = new TEnviMDFe();
            // idLote and versao belong to the lot wrapper; infMDFe gets its own versao further
            // down.
            mdfeEnvio.idLote = entMdfe.nrLote;
            mdfeEnvio.versao = "3.00";

            TMDFe mdfe = new TMDFe();
            mdfeEnvio.MDFe = mdfe;

            TMDFeInfMDFe infMdfe = new TMDFeInfMDFe();
            mdfe.infMDFe = infMdfe;

            // Diferença de envio para emissao por terceiro dependendo do CPF ou CNPj
            string emitDoc = string.Empty;
            // Convert.ToDecimal serves as a numeric test: "" gives 0, and a non-numeric string
            // throws FormatException. Converting to a number drops leading zeros, and PadLeft
            // restores them. For example, "01234567000189" becomes 1234567000189 and then
            // "01234567000189" again.
            decimal emitDocCPF = entMdfe.Emit_CPF == "" ? 0 : Convert.ToDecimal(entMdfe.Emit_CPF);
            decimal emitDocCNPJ = entMdfe.Emit_CNPJ == "" ? 0 : Convert.ToDecimal(entMdfe.Emit_CNPJ);
            // A non-zero CNPJ takes precedence over a CPF. The key always needs a 14-character
            // document, so a CPF is zero-padded to 14 here, even though the emit tag pads it only
            // to 11.
            if (emitDocCNPJ > decimal.Zero)
            {
                emitDoc = emitDocCNPJ.ToString().PadLeft(14, '0');
            }
            else if (emitDocCPF > decimal.Zero)
            {
                // Two extra rules apply only to a CPF emitter: the series must lie within 920..969
                // inclusive, and Ide_TipoEmitente must be 2. Either failure stops generation
                // before the key is built.
                if (entMdfe.Ide_Serie < 920 || entMdfe.Ide_Serie > 969)
                    throw new Exception("A série para MDF-e emitido por pessoa física deve ser no intervalo entre 920 e 969.");

                    if (entMdfe.Ide_TipoEmitente != 2)
                    throw new Exception("MDF-e emitido por pessoa física deve estar configurado no cadastro da empresa com o Tipo Emitente igual a Transportador de Carga Própria.");

                    emitDoc = emitDocCPF.ToString().PadLeft(14, '0');
                }

            // Monta chave de acesso do XML
            string chmdfe;
            int digitoVerificador;
            // When no numeric code was supplied, one is derived from the emission date plus the
            // last two digits of the manifest number and stored on the entity, so a repeated call
            // reuses it. Example: emission on 05/03/2024 with number 1234 gives "050324" + "34";
            // the int is 5032434, and PadLeft(8) below restores "05032434". Number 7 is first
            // padded to "07", which gives 5032407.
            if (entMdfe.Ide_CodNumericoChaveAcesso == 0)
            {
                string codNumericoChaveAcesso = entMdfe.Ide_NumeroMDFe.ToString().PadLeft(2, '0');
                codNumericoChaveAcesso = codNumericoChaveAcesso.Substring(codNumericoChaveAcesso.Length - 2);
                entMdfe.Ide_CodNumericoChaveAcesso = ConversorHelper.Int(string.Format("{0}{1}", entMdfe.Ide_DataHoraEmissao.ToString("ddMMyy"), codNumericoChaveAcesso));
            }

            // The fields are joined in this order, all fixed-width except cUF and tpEmis: cUF,
            // yyMM (4), emitter document (14), model (2), series (3), number (9), emission type,
            // numeric code (8). With a two-digit cUF and a one-digit tpEmis the result is 43
            // characters. GerarChaveCompleta then returns the completed key and hands the check
            // digit back through the out parameter.
            chmdfe = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}", entMdfe.Ide_CodUFEmitente,
                                                                entMdfe.Ide_DataHoraEmissao.ToString("yyMM"),
                                                                emitDoc,
                                                                entMdfe.Ide_ModeloManifesto.PadLeft(2, '0'),
                                                                entMdfe.Ide_Serie.ToString().PadLeft(3, '0'),
                                                                entMdfe.Ide_NumeroMDFe.ToString().PadLeft(9, '0'),
                                                                entMdfe.Ide_TipoEmissao.ToString(),
                                                                entMdfe.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0'));
            

            // Gerar dígito verificador da chave de acesso
            chmdfe = ManifestoHelper.GerarChaveCompleta(chmdfe, out digitoVerificador);

            // Preenche informações da chave
            infMdfe.Id = string.Format("MDFe{0}", chmdfe);
            infMdfe.versao = "3.00";
            // These fields are stored before the ide builder runs, because that builder reads
            // Ide_DigitoVerificador into cDV. Moving the CriarTag calls above this point would
            // emit the entity's previous digit.
            entMdfe.Ide_DigitoVerificador = digitoVerificador;
            entMdfe.Ide_ChaveAcessoMDFe = chmdfe;


            // Cria TAG
            infMdfe.ide = CriarTag_TMDFeInfMDFeIde(entMdfe, chmdfe);
            // ide must be built after the key fields are stored on the entity. It also validates
            // cUF, environment, emitter type, model, modal and both UFs, throwing on the first
            // invalid one.
            infMdfe.emit = CriarTag_TMDFeInfMDFeEmit(entMdfe);
            // infModal re-validates the modal and, only for the road modal, embeds a separately
            // serialized rodo element.
            infMdfe.infModal = CriarTag_TMDFeInfMDFeInfModal(entMdfe);

            infMdfe.seg = CriarTag_TMDFeInfMDFeSeg(entMdfe);
            infMdfe.prodPred = CriarTag_TMDFeInfMDFeProdPred(entMdfe);
            // infDoc is always an array, empty when there are no unloading cities, whereas the
            // optional seg and prodPred groups return null so they are left out.
            infMdfe.infDoc = CriarTag_TMDFeInfMDFeInfMunDescarga(entMdfe);


            // Totals are recomputed from the same unloading-city lists used for infDoc, so counts
            // and sums always match the documents listed there.
            infMdfe.tot = CriarTag_TMDFeInfMDFeTot(entMdfe);
            infMdfe.infAdic = CriarTag_TMDFeInfMDFeInfAdic(entMdfe);

            // Nova tag infRespTec - responsável técnico
            infMdfe.infRespTec = CriarTag_TMDFeInfMDFeinfRespTec(entMdfe);

            // Nova tag infMDFeSupl
            mdfe.infMDFeSupl = CriarTag_TMDFeInfMDFeSupl(entMdfe, certificado);
            // Salvar o QrCode contido no SupleMDFe
            entMdfe.InfoSup_QrCode = mdfe.infMDFeSupl.qrCodMDFe;


            // Serializa objeto gerando XML
            var xmlMDFe = UtilMDFe.Serializacao.Serializar(mdfeEnvio, "http://www.portalfiscal.inf.br/mdfe");
            // Ajustar XML gerado com base em alguns campos que possuem caracteres especiais como &precedido de espaço, caractere EN DASH, etc
            new XmlHelper().AjustarXML(entMdfe, xmlMDFe);

            //Assinar XML
            XmlElement signMDFe = AssinarXML.AssinarXmlMdfe(xmlMDFe, "infMDFe", certificado);
            // The signature covers infMDFe as it stands after serialization and AjustarXML, so any
            // later change to that element would no longer match it. It is appended as the last
            // child of the first MDFe element, after infMDFeSupl. If no MDFe element exists, the
            // signature is not attached.
            XmlNode mdfeNode = xmlMDFe.GetElementsByTagName("MDFe")[0];
            if (mdfeNode != null)
                mdfeNode.AppendChild(signMDFe);


            // Guards against an empty serialized document; through the public methods, the message
            // reaches Motivo.
            string xml = xmlMDFe.InnerXml;
            if (xml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xmlMDFe;
        }

        #region Métodos para criar TAG's de XML
        /// <summary>
        /// Most enum fields follow one pattern. The entity value is prefixed with "Item" to form
        /// the generated member name (1 gives "Item1"), checked with Enum.IsDefined so the error
        /// names the field, and then parsed. UF fields use the sigla itself as the member name.
        /// cMDF and cDV are read from the entity, so this must run after the key is built.
        /// </summary>
        private TMDFeInfMDFeIde CriarTag_TMDFeInfMDFeIde(MDFe entMdfe, string chave)
        {
            TMDFeInfMDFeIde ide = new TMDFeInfMDFeIde();

            //------------------------------------------
            // cUF
            //------------------------------------------
            string codigoUF = string.Format("Item{0}", entMdfe.Ide_CodUFEmitente);
            // Enum.IsDefined with a string looks for an exact, case-sensitive member name, so a
            // value passes only if it renders exactly as an existing member.
            if (!Enum.IsDefined(typeof(TCodUfIBGE), codigoUF))
                throw new Exception("Código da UF do emitente inválido!");
            ide.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), codigoUF);

            //------------------------------------------
            // tpAmb
            //------------------------------------------
            string ambiente = string.Format("Item{0}", entMdfe.Ide_Ambiente);
            if (!Enum.IsDefined(typeof(TAmb), ambiente))
                throw new Exception("Ambiente inválido!");
            ide.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), ambiente);

            //------------------------------------------
            // tpEmit
            //------------------------------------------
            string tipoDocFiscalEmitente = string.Format("Item{0}", entMdfe.Ide_TipoEmitente);
            if (!Enum.IsDefined(typeof(TEmit), tipoDocFiscalEmitente))
                throw new Exception("Tipo do emitente inválido!");
            ide.tpEmit = (TEmit)Enum.Parse(typeof(TEmit), tipoDocFiscalEmitente);

            //------------------------------------------
            // tpTransp
            //------------------------------------------
            if (entMdfe.Ide_TipoTranportador > 0) // Opções inciam por 1, 0 significa nulo
            {
                string tp = string.Format("Item{0}", entMdfe.Ide_TipoTranportador);
                if (!Enum.IsDefined(typeof(TTransp), tp))
                    throw new Exception("Tipo do transportador inválido!");

                ide.tpTransp = (TTransp)Enum.Parse(typeof(TTransp), tp);
                // The Specified flag tells the XmlSerializer whether to write tpTransp; when it is
                // false, the element is left out entirely.
                ide.tpTranspSpecified = true;
            }
            else
            {
                ide.tpTranspSpecified = false;
            }

            //------------------------------------------
            // mod
            //------------------------------------------
            string tipoModeloManifesto = string.Format("Item{0}", entMdfe.Ide_ModeloManifesto);
            if (!Enum.IsDefined(typeof(TModMD), tipoModeloManifesto))
                throw new Exception("Modelo do manifesto inválido!");
            ide.mod = (TModMD)Enum.Parse(typeof(TModMD), tipoModeloManifesto);

            //------------------------------------------
            // serie
            //------------------------------------------
            ide.serie = entMdfe.Ide_Serie.ToString();

            //------------------------------------------
            // nMDF
            //------------------------------------------
            ide.nMDF = entMdfe.Ide_NumeroMDFe.ToString();

            //------------------------------------------
            // cMDF
            //------------------------------------------
            ide.cMDF = entMdfe.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0');

            //------------------------------------------
            // cDV
            //------------------------------------------
            ide.cDV = entMdfe.Ide_DigitoVerificador.ToString();

            //------------------------------------------
            // modal
            //------------------------------------------
            string modalidadeMDFe = string.Format("Item{0}", entMdfe.Ide_ModalidadeTransporte);
            if (!Enum.IsDefined(typeof(TModalMD), modalidadeMDFe))
                throw new Exception("Modalidade do transporte inválido!");
            ide.modal = (TModalMD)Enum.Parse(typeof(TModalMD), modalidadeMDFe);

            //------------------------------------------
            // dhEmi
            //------------------------------------------
            DateTime horarioEmissao = entMdfe.Ide_DataHoraEmissao;
            // FusoHorarioHorasVariacao shifts the clock time itself before the offset text is
            // attached. For example, 10:00 with a variation of -1 becomes 09:00.
            if (entMdfe.FusoHorarioHorasVariacao != 0)
                horarioEmissao = horarioEmissao.AddHours(entMdfe.FusoHorarioHorasVariacao); // Aplicar fuso horário
            // The offset text is "-" plus FusoHorario with every minus removed, so the sign is
            // always minus. Both "-03:00" and "03:00" give, for example,
            // "2024-03-05T09:00:00-03:00".
            ide.dhEmi = String.Format("{0}-{1}", horarioEmissao.ToString("yyyy-MM-ddTHH:mm:ss"), entMdfe.FusoHorario.Replace("-", string.Empty));

            //------------------------------------------
            // tpEmis
            //------------------------------------------
            string tpEmitido = string.Format("Item{0}", entMdfe.Ide_TipoEmissao);
            // tpEmis and procEmi skip the IsDefined check. An unknown value therefore makes
            // Enum.Parse throw ArgumentException with the framework's own message instead of a
            // field-specific one.
            ide.tpEmis = (TMDFeInfMDFeIdeTpEmis)Enum.Parse(typeof(TMDFeInfMDFeIdeTpEmis), tpEmitido);

            //------------------------------------------
            // procEmi
            //------------------------------------------
            string tipoProEmi = string.Format("Item{0}", entMdfe.Ide_ProcessoMDFe);
            ide.procEmi = (TMDFeInfMDFeIdeProcEmi)Enum.Parse(typeof(TMDFeInfMDFeIdeProcEmi), tipoProEmi);

            //------------------------------------------
            // verProc
            //------------------------------------------
            ide.verProc = entMdfe.Ide_VersaoProcesso.Trim();

            //------------------------------------------
            // UFIni
            //------------------------------------------
            string iniMDFe = entMdfe.Ide_UFCarregamento; // Propriedade string para porteção do Enum
            // UF siglas are used directly as member names, so they must match exactly. An
            // upper-case sigla that is a member passes, while a lower-case or space-padded form of
            // it fails.
            if (!Enum.IsDefined(typeof(TUf), iniMDFe))
                throw new Exception("UF do carregamento inválido!");
            ide.UFIni = (TUf)Enum.Parse(typeof(TUf), iniMDFe);

            //------------------------------------------
            // UFFim
            //------------------------------------------
            string fimMDFe = entMdfe.Ide_UFDescarregamento; // Propriedade string para porteção do Enum
            if (!Enum.IsDefined(typeof(TUf), fimMDFe))
                throw new Exception("UF do descarregamento inválido!");
            ide.UFFim = (TUf)Enum.Parse(typeof(TUf), fimMDFe);

            //------------------------------------------
            // dhIniViagem
            //------------------------------------------
            // Propriedade não preenchida é enviado 01/01/1900 por padrão, não podemos enviar esse valor na tag
            if (Convert.ToDateTime(entMdfe.Ide_DataHoraInicioViagem.ToString("dd/MM/yyyy")) != Convert.ToDateTime("01/01/1900"))
            {
                // Reached only when the start date is not 01/01/1900. The comparison uses only the
                // date part, so any time on that day still counts as unset and the tag is omitted.
                // The offset is built the same way as for dhEmi.
                DateTime horarioInicioViagem = entMdfe.Ide_DataHoraInicioViagem;
                if (entMdfe.FusoHorarioHorasVariacao != 0)
                    horarioInicioViagem = horarioInicioViagem.AddHours(entMdfe.FusoHorarioHorasVariacao); // Aplicar fuso horário
                ide.dhIniViagem = String.Format("{0}-{1}", horarioInicioViagem.ToString("yyyy-MM-ddTHH:mm:ss"), entMdfe.FusoHorario.Replace("-", string.Empty));
            }

            //------------------------------------------
            // infMunCarrega
            //------------------------------------------
            ide.infMunCarrega = CriarTag_TMDFeInfMDFeIdeInfMunCarrega(entMdfe);

            //------------------------------------------
            // infPercurso
            //------------------------------------------
            ide.infPercurso = CriarTag_TMDFeInfMDFeIdeInfPercurso(entMdfe);

            return ide;
        }

        /// <summary>
        /// Returns null for an empty list so the serializer omits the group. Otherwise it writes
        /// one entry per loading city in list order, with the code as text and the name as given.
        /// </summary>
        private TMDFeInfMDFeIdeInfMunCarrega[] CriarTag_TMDFeInfMDFeIdeInfMunCarrega(MDFe entMdfe)
        {
            if (entMdfe.ListaMunicipiosCarregamento.Count <= 0)
                return null;

            var lstInfMunCarrega = new List<TMDFeInfMDFeIdeInfMunCarrega>();
            foreach (MDFeMunicipiosCarregamento mdfeMunicipioCarregamento in entMdfe.ListaMunicipiosCarregamento)
            {
                var infMunCarrega = new TMDFeInfMDFeIdeInfMunCarrega();
                infMunCarrega.cMunCarrega = mdfeMunicipioCarregamento.CodMunicipio.ToString();
                infMunCarrega.xMunCarrega = mdfeMunicipioCarregamento.NomeMunicipio;
                lstInfMunCarrega.Add(infMunCarrega);
            }
            return lstInfMunCarrega.ToArray();
        }

        /// <summary>
        /// Writes one infPercurso per transit UF in list order, or returns null when there are
        /// none. Each sigla is checked against the envio schema's TUf, and the first unknown one
        /// stops generation.
        /// </summary>
        private TMDFeInfMDFeIdeInfPercurso[] CriarTag_TMDFeInfMDFeIdeInfPercurso(MDFe entMdfe)
        {
            if (entMdfe.ListaPercurso.Count <= 0)
                return null;

            var infPercursoList = new List<TMDFeInfMDFeIdeInfPercurso>();
            foreach (MDFePercurso mdfePercurso in entMdfe.ListaPercurso)
            {
                var infPercurso = new TMDFeInfMDFeIdeInfPercurso();

                string percursoUF = mdfePercurso.UFPercurso; // Propriedade string para porteção do Enum
                if (!Enum.IsDefined(typeof(TUf), percursoUF))
                    throw new Exception("UF do percurso inválido!");
                infPercurso.UFPer = (TUf)Enum.Parse(typeof(TUf), mdfePercurso.UFPercurso);

                infPercursoList.Add(infPercurso);
            }
            return infPercursoList.ToArray();
        }

        /// <summary>
        /// Emitter identification follows the same choice as GerarMDFe: a non-zero CNPJ wins,
        /// otherwise a non-zero CPF. Here the original strings are padded (CNPJ to 14, CPF to 11)
        /// rather than the numeric forms used for the key.
        /// </summary>
        private TMDFeInfMDFeEmit CriarTag_TMDFeInfMDFeEmit(MDFe entMdfe)
        {
            TMDFeInfMDFeEmit emit = new TMDFeInfMDFeEmit();

            //------------------------------------------
            // CNPJ / CPF
            //------------------------------------------
            decimal emitDocCPF = entMdfe.Emit_CPF == "" ? 0 : Convert.ToDecimal(entMdfe.Emit_CPF);
            decimal emitDocCNPJ = entMdfe.Emit_CNPJ == "" ? 0 : Convert.ToDecimal(entMdfe.Emit_CNPJ);

            if (emitDocCNPJ > decimal.Zero)
            {
                emit.ItemElementName = ItemChoiceType.CNPJ;
                emit.Item = entMdfe.Emit_CNPJ.PadLeft(14, '0');
            }
            else if (emitDocCPF > decimal.Zero)
            {
                emit.ItemElementName = ItemChoiceType.CPF;
                emit.Item = entMdfe.Emit_CPF.PadLeft(11, '0');
            }

            //------------------------------------------
            // xNome
            //------------------------------------------            
            // Até 60 caracteres
            if (entMdfe.Emit_NomeRazaoSocial.Length > 60)
                entMdfe.Emit_NomeRazaoSocial = entMdfe.Emit_NomeRazaoSocial.Substring(0, 60);
            // xNome is capped at 60 characters by shortening Emit_NomeRazaoSocial on the entity
            // itself, so the caller sees the shortened name after generation. A 75-character name
            // keeps its first 60.
            emit.xNome = entMdfe.Emit_NomeRazaoSocial;

            //------------------------------------------
            // xFant
            //------------------------------------------
            // A tag é opcional
            if (!string.IsNullOrEmpty(entMdfe.Emit_NomeFantasia))
                emit.xFant = entMdfe.Emit_NomeFantasia;

            //------------------------------------------
            // IE
            //------------------------------------------
            if (!string.IsNullOrEmpty(entMdfe.Emit_InscricaoEstadual))
                emit.IE = entMdfe.Emit_InscricaoEstadual;

            // The address group is always created. Only xCpl, CEP, fone and email are optional,
            // and nro becomes "0" when empty.
            emit.enderEmit = new TEndeEmi();

            //------------------------------------------
            // xLgr
            //------------------------------------------
            emit.enderEmit.xLgr = entMdfe.Emit_Logradouro;

            //------------------------------------------
            // nro
            //------------------------------------------
            emit.enderEmit.nro = string.IsNullOrEmpty(entMdfe.Emit_Numero) ? "0" : entMdfe.Emit_Numero;

            //------------------------------------------
            // xCpl
            //------------------------------------------
            if (!string.IsNullOrEmpty(entMdfe.Emit_Complemento))
                emit.enderEmit.xCpl = entMdfe.Emit_Complemento;

            //------------------------------------------
            // xBairro
            //------------------------------------------
            emit.enderEmit.xBairro = entMdfe.Emit_Bairro;

            //------------------------------------------
            // cMun
            //------------------------------------------
            emit.enderEmit.cMun = entMdfe.Emit_CodMunicipio.ToString();

            //------------------------------------------
            // xMun
            //------------------------------------------
            emit.enderEmit.xMun = entMdfe.Emit_NomeMunicipio;

            //------------------------------------------
            // CEP
            //------------------------------------------
            if (!string.IsNullOrEmpty(entMdfe.Emit_CEP))
                emit.enderEmit.CEP = entMdfe.Emit_CEP.PadLeft(8, '0');

            //------------------------------------------
            // UF
            //------------------------------------------
            string emitUF = entMdfe.Emit_SiglaUF; // Propriedade string para porteção do Enum
            if (!Enum.IsDefined(typeof(TUf), emitUF))
                throw new Exception("UF do emitente inválido!");
            emit.enderEmit.UF = (TUf)Enum.Parse(typeof(TUf), emitUF);

            //------------------------------------------
            // fone
            //------------------------------------------
            if (!string.IsNullOrEmpty(entMdfe.Emit_Telefone))
                emit.enderEmit.fone = entMdfe.Emit_DDD.ToString() + entMdfe.Emit_Telefone.ToString();

            //------------------------------------------
            // email
            //------------------------------------------
            if (!string.IsNullOrEmpty(entMdfe.Emit_Email))
                emit.enderEmit.email = entMdfe.Emit_Email;

            // fone and email are set only when present. fone joins DDD and number with no
            // separator, so DDD 11 and "987654321" give "11987654321".
            return emit;
        }

        /// <summary>
        /// Always returns an infModal with versaoModal "3.00". Its Any content is filled only for
        /// TModalMD.Item1, the road layout; any other valid modal yields an infModal with Any
        /// unset.
        /// </summary>
        private TMDFeInfMDFeInfModal CriarTag_TMDFeInfMDFeInfModal(MDFe entMdfe)
        {            
            TMDFeInfMDFeInfModal infModal = new TMDFeInfMDFeInfModal();
            infModal.versaoModal = "3.00";

            string modalidadeMDFe = string.Format("Item{0}", entMdfe.Ide_ModalidadeTransporte);
            if (!Enum.IsDefined(typeof(TModalMD), modalidadeMDFe))
                throw new Exception("Modalidade do transporte inválido!");

            switch ((TModalMD)Enum.Parse(typeof(TModalMD), modalidadeMDFe))
            {
                // Preenche XmlElement -> Layout Rodoviário
                case TModalMD.Item1:
                    // The road group is serialized into its own XmlElement and placed in Any, so
                    // its content uses the rodoviário schema types rather than the envio ones.
                    infModal.Any = CriarTag_ModalRodoriario(entMdfe);
                    break;
            }

            return infModal;
        }

        /// <summary>
        /// Returns null when there is no insurance so the seg group is omitted; otherwise it writes
        /// one seg per entry. Each entry needs a valid ResponsavelSeguro. The responsible party's
        /// CNPJ wins over the CPF, and no document is set when both are empty.
        /// </summary>
        private TMDFeInfMDFeSeg[] CriarTag_TMDFeInfMDFeSeg(MDFe entMdfe)
        {
            if (entMdfe.ListaSeguroCarga.Count <= 0)
                return null;

            var lstInfSeg = new List<TMDFeInfMDFeSeg>();
            foreach (MDFeSeguroCarga mdfeSeguroCarga in entMdfe.ListaSeguroCarga)
            {
                #region Informações do Seguro
                // O grupo de informações do seguro é opcional, pois o emitente poderá não ter essas informações no momento da
                // emissão do MDF-e.
                var infSeg = new TMDFeInfMDFeSeg();
                lstInfSeg.Add(infSeg);

                //------------------------------------------
                // infResp
                //------------------------------------------
                var infResp = new TMDFeInfMDFeSegInfResp();
                infSeg.infResp = infResp;

                string itemResponsavelSeguro = string.Format("Item{0}", mdfeSeguroCarga.ResponsavelSeguro);
                if (!Enum.IsDefined(typeof(TMDFeInfMDFeSegInfRespRespSeg), itemResponsavelSeguro))
                    throw new Exception("Responsável do seguro inválido!");
                infResp.respSeg = (TMDFeInfMDFeSegInfRespRespSeg)Enum.Parse(typeof(TMDFeInfMDFeSegInfRespRespSeg), itemResponsavelSeguro);

                if (!string.IsNullOrEmpty(mdfeSeguroCarga.ResponsavelSeguro_CNPJ))
                {
                    infResp.ItemElementName = ItemChoiceType1.CNPJ;
                    infResp.Item = mdfeSeguroCarga.ResponsavelSeguro_CNPJ.PadLeft(14, '0');
                }
                else if (!string.IsNullOrEmpty(mdfeSeguroCarga.ResponsavelSeguro_CPF))
                {
                    infResp.ItemElementName = ItemChoiceType1.CPF;
                    infResp.Item = mdfeSeguroCarga.ResponsavelSeguro_CPF.PadLeft(11, '0');
                }

                //------------------------------------------
                // infSeg
                //------------------------------------------
                if (!string.IsNullOrEmpty(mdfeSeguroCarga.Seguradora_CNPJ))
                {
                    // The insurer group is written only when the insurer CNPJ is present. Its name
                    // is cut to 30 characters, so a 35-character name keeps its first 30.
                    var infSegRg = new TMDFeInfMDFeSegInfSeg();
                    infSeg.infSeg = infSegRg;

                    string seguradoraNome = mdfeSeguroCarga.NomeSeguradora;
                    if (seguradoraNome.Length > 30)
                        seguradoraNome = seguradoraNome.Substring(0, 30);
                    infSegRg.xSeg = seguradoraNome;

                    infSegRg.CNPJ = mdfeSeguroCarga.Seguradora_CNPJ.PadLeft(14, '0');
                }

                //------------------------------------------
                // nApol
                //------------------------------------------
                if (!string.IsNullOrEmpty(mdfeSeguroCarga.NumeroApolice))
                    infSeg.nApol = mdfeSeguroCarga.NumeroApolice; // Obrigatório com mínimo de 1 e máximo de 20 caracteres.


                //------------------------------------------
                // nAver
                //------------------------------------------
                infSeg.nAver = mdfeSeguroCarga.NumeroAverbacao.ToArray();
                #endregion
            }

            // nAver has already been set from NumeroAverbacao for every entry; it is an empty
            // array when there are no numbers.
            return lstInfSeg.ToArray();
        }

        /// <summary>
        /// Returns null when both cargo type and product description are empty. If only the
        /// description is filled, the empty type becomes "Item" and fails the IsDefined check. So a
        /// cargo type is required whenever any product data is given.
        /// </summary>
        private TMDFeInfMDFeProdPred CriarTag_TMDFeInfMDFeProdPred(MDFe entMDFe)
        {
            if (string.IsNullOrEmpty(entMDFe.Ide_TipoCarga) && string.IsNullOrEmpty(entMDFe.Ide_DescricaoProdutoPredominante))
                return null;

            var prodPred = new TMDFeInfMDFeProdPred();

            string itemCarga = string.Format("Item{0}", entMDFe.Ide_TipoCarga);
            if (!Enum.IsDefined(typeof(TMDFeInfMDFeProdPredTpCarga), itemCarga))
                throw new Exception("Tipo da Carga inválido!");
            prodPred.tpCarga = (TMDFeInfMDFeProdPredTpCarga)Enum.Parse(typeof(TMDFeInfMDFeProdPredTpCarga), itemCarga);

            prodPred.xProd = entMDFe.Ide_DescricaoProdutoPredominante;

            // cEAN and NCM are optional and written only when filled, while xProd is copied even
            // if empty.
            if (!string.IsNullOrEmpty(entMDFe.Ide_CodigoBarraProdutoPredominante))
                prodPred.cEAN = entMDFe.Ide_CodigoBarraProdutoPredominante;

            if (!string.IsNullOrEmpty(entMDFe.Ide_NCMProdutoPredominante))
                prodPred.NCM = entMDFe.Ide_NCMProdutoPredominante;

            // infLotacao is built when either end has a CEP or a complete latitude/longitude pair.
            // Both ends are then created, and an end without data gets an empty item list.
            if (!string.IsNullOrEmpty(entMDFe.Ide_CEPCidadeCarregamento) || (!string.IsNullOrEmpty(entMDFe.Ide_LatitudeCidadeCarregamento) && !string.IsNullOrEmpty(entMDFe.Ide_LongitudeCidadeCarregamento)) ||
                (!string.IsNullOrEmpty(entMDFe.Ide_CEPCidadeDescarregamento)) || (!string.IsNullOrEmpty(entMDFe.Ide_LatitudeCidadeDescarregamento) && !string.IsNullOrEmpty(entMDFe.Ide_LongitudeCidadeDescarregamento)))
                prodPred.infLotacao = CriarTag_TMDFeInfMDFeProdPredInfLotacao(entMDFe);

            return prodPred;
        }

        private TMDFeInfMDFeProdPredInfLotacao CriarTag_TMDFeInfMDFeProdPredInfLotacao(MDFe entMDFe)
        {
            var infLotacao = new TMDFeInfMDFeProdPredInfLotacao();
            infLotacao.infLocalCarrega = CriarTag_TMDFeInfMDFeProdPredInfLotacaoInfLocalCarrega(entMDFe);
            infLotacao.infLocalDescarrega = CriarTag_TMDFeInfMDFeProdPredInfLotacaoInfLocalDescarrega(entMDFe);
            return infLotacao;
        }

        /// <summary>
        /// A CEP takes precedence over coordinates, and coordinates are used only as a complete
        /// pair. ItemsElementName tells the serializer which element each Items entry becomes, so
        /// the two arrays are kept in the same order: latitude first, then longitude.
        /// </summary>
        private TMDFeInfMDFeProdPredInfLotacaoInfLocalCarrega CriarTag_TMDFeInfMDFeProdPredInfLotacaoInfLocalCarrega(MDFe entMDFe)
        {
            var lotacaoInfLocalCarrega = new TMDFeInfMDFeProdPredInfLotacaoInfLocalCarrega();
            List<string> confLocalCarregaItems = new List<string>();

            if (!string.IsNullOrEmpty(entMDFe.Ide_CEPCidadeCarregamento))
            {
                lotacaoInfLocalCarrega.ItemsElementName = new ItemsChoiceType[1];
                confLocalCarregaItems.Add(entMDFe.Ide_CEPCidadeCarregamento);
            }
            else if (!string.IsNullOrEmpty(entMDFe.Ide_LatitudeCidadeCarregamento) && !string.IsNullOrEmpty(entMDFe.Ide_LongitudeCidadeCarregamento))
            {
                lotacaoInfLocalCarrega.ItemsElementName = new ItemsChoiceType[] { ItemsChoiceType.latitude, ItemsChoiceType.longitude };

                // Coordinates are rounded to 6 decimal places, and a comma decimal separator from
                // the current culture is turned into a dot. For example, "-23,550520" becomes
                // "-23.550520".
                if (!string.IsNullOrEmpty(entMDFe.Ide_LatitudeCidadeCarregamento))
                    confLocalCarregaItems.Add(ConversorHelper.Round(entMDFe.Ide_LatitudeCidadeCarregamento, 6).ToString().Replace(",", "."));

                if (!string.IsNullOrEmpty(entMDFe.Ide_LongitudeCidadeCarregamento))
                    confLocalCarregaItems.Add(ConversorHelper.Round(entMDFe.Ide_LongitudeCidadeCarregamento, 6).ToString().Replace(",", "."));
            }

            lotacaoInfLocalCarrega.Items = confLocalCarregaItems.ToArray();
            return lotacaoInfLocalCarrega;
        }

        /// <summary>
        /// Applies the same rules as the loading end to the unloading CEP or coordinates, using
        /// ItemsChoiceType1.
        /// </summary>
        private TMDFeInfMDFeProdPredInfLotacaoInfLocalDescarrega CriarTag_TMDFeInfMDFeProdPredInfLotacaoInfLocalDescarrega(MDFe entMDFe)
        {
            var lotacaoInfLocalDescarrega = new TMDFeInfMDFeProdPredInfLotacaoInfLocalDescarrega();
            List<string> confLocalDescarregaItems = new List<string>();

            if (!string.IsNullOrEmpty(entMDFe.Ide_CEPCidadeDescarregamento))
            {
                lotacaoInfLocalDescarrega.ItemsElementName = new ItemsChoiceType1[1];
                confLocalDescarregaItems.Add(entMDFe.Ide_CEPCidadeDescarregamento);
            }
            else if (!string.IsNullOrEmpty(entMDFe.Ide_LatitudeCidadeDescarregamento) && !string.IsNullOrEmpty(entMDFe.Ide_LongitudeCidadeDescarregamento))
            {
                lotacaoInfLocalDescarrega.ItemsElementName = new ItemsChoiceType1[] { ItemsChoiceType1.latitude, ItemsChoiceType1.longitude };

                if (!string.IsNullOrEmpty(entMDFe.Ide_LatitudeCidadeDescarregamento))
                    confLocalDescarregaItems.Add(ConversorHelper.Round(entMDFe.Ide_LatitudeCidadeDescarregamento, 6).ToString().Replace(",", "."));

                if (!string.IsNullOrEmpty(entMDFe.Ide_LongitudeCidadeDescarregamento))
                    confLocalDescarregaItems.Add(ConversorHelper.Round(entMDFe.Ide_LongitudeCidadeDescarregamento, 6).ToString().Replace(",", "."));
            }

            lotacaoInfLocalDescarrega.Items = confLocalDescarregaItems.ToArray();
            return lotacaoInfLocalDescarrega;
        }

        /// <summary>
        /// Writes one infMunDescarga per unloading city, each with its own CT-e and NF-e lists. An
        /// empty city list yields an empty array rather than null. The per-city MDFeCTe and MDFeNFe
        /// lists are enumerated directly, so they are expected to be non-null.
        /// </summary>
        private TMDFeInfMDFeInfMunDescarga[] CriarTag_TMDFeInfMDFeInfMunDescarga(MDFe entMdfe)
        {
            var infMdfeList = new List<TMDFeInfMDFeInfMunDescarga>();
            foreach (MDFeMunicipiosDescarregamento mdfeMunicipioCarregamento in entMdfe.ListaMunicipiosDescarregamento)
            {
                var infMdfe = new TMDFeInfMDFeInfMunDescarga();

                infMdfe.cMunDescarga = mdfeMunicipioCarregamento.CodMunicipio.ToString();
                infMdfe.xMunDescarga = mdfeMunicipioCarregamento.NomeMunicipio.ToString();
                infMdfe.infCTe = CriarTag_TMDFeInfMDFeInfMunDescargaInfCTe(mdfeMunicipioCarregamento.MDFeCTe);
                infMdfe.infNFe = CriarTag_TMDFeInfMDFeInfMunDescargaInfNFe(mdfeMunicipioCarregamento.MDFeNFe);

                infMdfeList.Add(infMdfe);
            }

            return infMdfeList.ToArray();
        }

        /// <summary>
        /// Writes one infCTe per list entry in order, with the key as text. SegCodBarra is set only
        /// when the second-barcode field is filled.
        /// </summary>
        private TMDFeInfMDFeInfMunDescargaInfCTe[] CriarTag_TMDFeInfMDFeInfMunDescargaInfCTe(List<MDFeCTe> ListaCTe)
        {
            var infCTes = new List<TMDFeInfMDFeInfMunDescargaInfCTe>();
            foreach (MDFeCTe mdfeCTe in ListaCTe)
            {
                var infCte = new TMDFeInfMDFeInfMunDescargaInfCTe();
                infCte.chCTe = mdfeCTe.ChaveAcesso.ToString();
                if (!string.IsNullOrEmpty(mdfeCTe.SegudnoCodigoBarra))
                    infCte.SegCodBarra = mdfeCTe.SegudnoCodigoBarra;
                infCTes.Add(infCte);
            }

            return infCTes.ToArray();
        }

        /// <summary>
        /// Writes one infNFe per list entry in order, with the key as text. SegCodBarra is set only
        /// when the second-barcode field is filled.
        /// </summary>
        private TMDFeInfMDFeInfMunDescargaInfNFe[] CriarTag_TMDFeInfMDFeInfMunDescargaInfNFe(List<MDFeNFe> ListaNFe)
        {
            var infNFes = new List<TMDFeInfMDFeInfMunDescargaInfNFe>();
            foreach (MDFeNFe mdfeNFe in ListaNFe)
            {
                var infNfe = new TMDFeInfMDFeInfMunDescargaInfNFe();
                infNfe.chNFe = mdfeNFe.ChaveAcesso.ToString();
                if (!string.IsNullOrEmpty(mdfeNFe.SegudnoCodigoBarra))
                    infNfe.SegCodBarra = mdfeNFe.SegudnoCodigoBarra;
                infNFes.Add(infNfe);
            }

            return infNFes.ToArray();
        }

        /// <summary>
        /// Counts and sums every CT-e and NF-e across all unloading cities. Example: one city has a
        /// CT-e of value 1000 and weight 500, and another has NF-es of values 200 and 300 with
        /// weights 10 and 20. That gives qCTe "1", qNFe "2", a cargo value of 1500 formatted with 2
        /// decimals and a weight of 530 formatted with 4, both with '.' as separator. A zero count
        /// leaves qCTe or qNFe unset.
        /// </summary>
        private TMDFeInfMDFeTot CriarTag_TMDFeInfMDFeTot(MDFe entMdfe)
        {
            //------------------------------------------
            // tot
            //------------------------------------------                        
            TMDFeInfMDFeTot infTot = new TMDFeInfMDFeTot();

            int qtdCTes = 0;
            int qtdNFes = 0;
            decimal valorCarga = 0;
            decimal qtdCarga = 0;

            List<MDFeCTe> listaCTe = new List<MDFeCTe>();
            List<MDFeNFe> listaNFe = new List<MDFeNFe>();
            foreach (MDFeMunicipiosDescarregamento mdfeMunicipioCarregamento in entMdfe.ListaMunicipiosDescarregamento)
            {
                listaCTe.AddRange(mdfeMunicipioCarregamento.MDFeCTe);
                listaNFe.AddRange(mdfeMunicipioCarregamento.MDFeNFe);
            }

            if(listaCTe.Count > 0)
            {
                qtdCTes += listaCTe.Count();
                valorCarga += listaCTe.Sum(x => x.ValorTotalCarga);
                qtdCarga += listaCTe.Sum(x => x.PesoBrutoCarga);
            }
            
            if(listaNFe.Count > 0)
            {
                qtdNFes = listaNFe.Count();
                valorCarga += listaNFe.Sum(x => x.ValorTotalCarga);
                qtdCarga += listaNFe.Sum(x => x.PesoBrutoCarga);
            }
            
            if (qtdCTes > 0)
                infTot.qCTe = qtdCTes.ToString();

            if (qtdNFes > 0)
                infTot.qNFe = qtdNFes.ToString();

            infTot.vCarga = ValidarCampo.ValidarCampoDecimal(valorCarga, _decimal2casas, '.');
            infTot.cUnid = TMDFeInfMDFeTotCUnid.Item01; // Obrigatoriamente será utilizado a opção de peso  em Kg
            infTot.qCarga = ValidarCampo.ValidarCampoDecimal(qtdCarga, _decimal4casas, '.');

            return infTot;
        }

        /// <summary>
        /// Always returns the group, even when it ends up without children. Each text is copied
        /// only when it is neither null nor empty.
        /// </summary>
        private TMDFeInfMDFeInfAdic CriarTag_TMDFeInfMDFeInfAdic(MDFe entMdfe)
        {
            var infAdic = new TMDFeInfMDFeInfAdic();

            if (entMdfe.Info_Fisco != string.Empty && entMdfe.Info_Fisco != null)
                infAdic.infAdFisco = entMdfe.Info_Fisco;

            if (entMdfe.Info_Complementares != string.Empty && entMdfe.Info_Complementares != null)
                infAdic.infCpl = entMdfe.Info_Complementares;

            return infAdic;
        }

        #region Métodos do Modal Rodoviário

        /// <summary>
        /// infANTT, with its CIOT and contratante lists, is created only when an RNTRC is present.
        /// The traction vehicle is always built and trailers are optional. The result is the root
        /// element of a standalone document serialized in the MDF-e namespace, ready to go into
        /// infModal's Any.
        /// </summary>
        private XmlElement CriarTag_ModalRodoriario(MDFe entMdfe)
        {
            var rodo = new rodo();

            if (!string.IsNullOrEmpty(entMdfe.Rodo_RNTRC))
            {
                rodoInfANTT infANTT = new rodoInfANTT();
                rodo.infANTT = infANTT;

                infANTT.RNTRC = entMdfe.Rodo_RNTRC;
                infANTT.infCIOT = CriarTag_RodoInfANTTInfCIOT(entMdfe);
                infANTT.infContratante = CriarTag_RodoInfANTTInfContratante(entMdfe);
            }

            rodo.veicTracao = CriarTag_RodoVeicTracao(entMdfe);
            rodo.veicReboque = CriarTag_RodoVeicReboque(entMdfe);

            var xmlRodo = UtilMDFe.Serializacao.Serializar(rodo, "http://www.portalfiscal.inf.br/mdfe");
            if (xmlRodo.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerarl o xml do layout rodoviário");
            return xmlRodo.DocumentElement;
        }

        private rodoVeicTracao CriarTag_RodoVeicTracao(MDFe entMdfe)
        {
            var tracao = new rodoVeicTracao();

            // A missing traction plate stops generation. The plate is upper-cased, so "abc1d23"
            // becomes "ABC1D23".
            if (string.IsNullOrEmpty(entMdfe.VeiTra_PlacaVeiculo))
                throw new Exception("Veículo de tração não informado no MDF-e.");

            tracao.placa = entMdfe.VeiTra_PlacaVeiculo.ToUpper();
            if (!string.IsNullOrEmpty(entMdfe.VeiTra_Renavam))
                tracao.RENAVAM = entMdfe.VeiTra_Renavam;
            // tara is always written as an integer from ConversorHelper.Int, while capKG and capM3
            // are written only when positive.
            tracao.tara = ConversorHelper.Int(entMdfe.VeiTra_Tara).ToString();

            if (entMdfe.VeiTra_CapacidadeKG > decimal.Zero)
                tracao.capKG = ConversorHelper.Int(entMdfe.VeiTra_CapacidadeKG).ToString();

            if (entMdfe.VeiTra_CapacidadeM3 > decimal.Zero)
                tracao.capM3 = ConversorHelper.Int(entMdfe.VeiTra_CapacidadeM3).ToString();

            tracao.prop = CriarTag_RodoVeicTracaoProp(entMdfe);
            tracao.condutor = CriarTag_RodoVeicTracaoCondutor(entMdfe);

            // Codes are padded to two digits before the prefix is added, so a tipo rodado of 3 is
            // checked as "Item03".
            string itemTipoRodado = string.Format("Item{0}", entMdfe.VeiTra_TipoRodado.ToString().PadLeft(2, '0'));
            if (!Enum.IsDefined(typeof(rodoVeicTracaoTpRod), itemTipoRodado))
                throw new Exception("Tipo do rodado inválido!");
            tracao.tpRod = (rodoVeicTracaoTpRod)Enum.Parse(typeof(rodoVeicTracaoTpRod), itemTipoRodado);

            string itemTipoCarroceria = string.Format("Item{0}", entMdfe.VeiTra_TipoCarroceria.ToString().PadLeft(2, '0'));
            if (!Enum.IsDefined(typeof(rodoVeicTracaoTpCar), itemTipoCarroceria))
                throw new Exception("Tipo da carroceria inválido!");
            tracao.tpCar = (rodoVeicTracaoTpCar)Enum.Parse(typeof(rodoVeicTracaoTpCar), itemTipoCarroceria);

            //------------------------------------------
            // UF
            //------------------------------------------
            string tracaoUF = entMdfe.VeiTra_UFVeiculoLicenciamento; // Propriedade string para porteção do Enum
            // Vehicle UFs are checked against the rodoviário schema's own TUf, a separate enum
            // from the envio TUf used in ide and emit.
            if (!Enum.IsDefined(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF))
                throw new Exception("UF do licenciamento do veiculo inválido!");
            tracao.UF = (Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf)Enum.Parse(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF);

            return tracao;
        }

        /// <summary>
        /// Returns null, so prop is omitted, when no owner name is given. The CNPJ is used when
        /// present, otherwise the CPF. UF must be in the rodoviário TUf, and tpProp uses the code
        /// unpadded (1 gives "Item1"), unlike tpRod and tpCar.
        /// </summary>
        private rodoVeicTracaoProp CriarTag_RodoVeicTracaoProp(MDFe entMdfe)
        {
            if (string.IsNullOrEmpty(entMdfe.VeiTra_NomeProprietario))
                return null;

            var veicTraProp = new rodoVeicTracaoProp();

            if (!string.IsNullOrEmpty(entMdfe.VeiTra_CNPJProprietario))
            {
                veicTraProp.ItemElementName = ItemChoiceType3.CNPJ;
                veicTraProp.Item = entMdfe.VeiTra_CNPJProprietario.PadLeft(14, '0');
            }
            else
            {
                veicTraProp.ItemElementName = ItemChoiceType3.CPF;
                veicTraProp.Item = entMdfe.VeiTra_CPFProprietario.PadLeft(11, '0');
            }

            veicTraProp.RNTRC = entMdfe.VeiTra_RNTRCProprietario;
            veicTraProp.xNome = entMdfe.VeiTra_NomeProprietario.ToString();
            veicTraProp.IE = entMdfe.VeiTra_InscricaoEstadualProprietario;

            string tracaoUF = entMdfe.VeiTra_UFProprietario; // Propriedade string para porteção do Enum
            if (!Enum.IsDefined(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF))
                throw new Exception("UF do proprietário do veiculo inválido!");
            veicTraProp.UF = (Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf)Enum.Parse(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF);

            string itemTipoProp = string.Format("Item{0}", entMdfe.VeiTra_TipoProprietario.ToString());
            if (!Enum.IsDefined(typeof(rodoVeicTracaoPropTpProp), itemTipoProp))
                throw new Exception("Tipo do proprietário inválido!");
            veicTraProp.tpProp = (rodoVeicTracaoPropTpProp)Enum.Parse(typeof(rodoVeicTracaoPropTpProp), itemTipoProp);

            return veicTraProp;
        }

        /// <summary>
        /// Writes one condutor per entry of ListaCondutor in order, with the CPF padded to 11. An
        /// empty list produces an empty array, not null.
        /// </summary>
        private rodoVeicTracaoCondutor[] CriarTag_RodoVeicTracaoCondutor(MDFe entMdfe)
        {
            var condutores = new List<rodoVeicTracaoCondutor>();

            foreach (var condutor in entMdfe.ListaCondutor)
            {
                var motorista = new rodoVeicTracaoCondutor();
                motorista.xNome = condutor.Nome.ToString();
                motorista.CPF = condutor.CPF.PadLeft(11, '0');

                condutores.Add(motorista);
            }

            return condutores.ToArray();
        }

        /// <summary>
        /// Returns null when there are no trailers. Each trailer is added to the list before its
        /// fields are filled. The plate is used as given, without the upper-casing applied to the
        /// traction vehicle. Capacity, carroceria padding and UF rules match the traction vehicle.
        /// </summary>
        private rodoVeicReboque[] CriarTag_RodoVeicReboque(MDFe entMdfe)
        {
            if (entMdfe.ListaVeiculoReboque.Count <= 0)
                return null;

            var reboques = new List<rodoVeicReboque>();

            foreach (MDFeVeiculoReboque veicReb in entMdfe.ListaVeiculoReboque)
            {
                var reboque = new rodoVeicReboque();
                reboques.Add(reboque);

                reboque.placa = veicReb.PlacaVeiculo;
                if (!string.IsNullOrEmpty(veicReb.Renavam))
                    reboque.RENAVAM = veicReb.Renavam;
                reboque.tara = ConversorHelper.Int(veicReb.Tara).ToString();

                if (veicReb.CapacidadeKG > decimal.Zero)
                    reboque.capKG = ConversorHelper.Int(veicReb.CapacidadeKG).ToString();

                if (veicReb.CapacidadeM3 > decimal.Zero)
                    reboque.capM3 = ConversorHelper.Int(veicReb.CapacidadeM3).ToString();

                reboque.prop = CriarTag_RodoVeicReboqueProp(veicReb);

                string itemTipoCarroceria = string.Format("Item{0}", veicReb.TipoCarroceria.ToString().PadLeft(2, '0'));
                if (!Enum.IsDefined(typeof(rodoVeicReboqueTpCar), itemTipoCarroceria))
                    throw new Exception("Tipo da carroceria do reboque inválido!");
                reboque.tpCar = (rodoVeicReboqueTpCar)Enum.Parse(typeof(rodoVeicReboqueTpCar), itemTipoCarroceria);

                //------------------------------------------
                // UF
                //------------------------------------------
                string tracaoUF = veicReb.UFVeiculoLicenciamento; // Propriedade string para porteção do Enum
                if (!Enum.IsDefined(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF))
                    throw new Exception("UF do licenciamento do reboque inválido!");
                reboque.UF = (Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf)Enum.Parse(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF);
            }

            return reboques.ToArray();
        }

        /// <summary>
        /// Applies the same rules as the traction owner: null without a name, CNPJ over CPF, UF
        /// from the rodoviário TUf and tpProp unpadded.
        /// </summary>
        private rodoVeicReboqueProp CriarTag_RodoVeicReboqueProp(MDFeVeiculoReboque veicReb)
        {
            if (string.IsNullOrEmpty(veicReb.NomeProprietario))
                return null;

            var veicReboqueProp = new rodoVeicReboqueProp();

            if (!string.IsNullOrEmpty(veicReb.CNPJProprietario))
            {
                veicReboqueProp.ItemElementName = ItemChoiceType4.CNPJ;
                veicReboqueProp.Item = veicReb.CNPJProprietario.PadLeft(14, '0');
            }
            else
            {
                veicReboqueProp.ItemElementName = ItemChoiceType4.CPF;
                veicReboqueProp.Item = veicReb.CPFProprietario.PadLeft(11, '0');
            }

            veicReboqueProp.RNTRC = veicReb.RNTRCProprietario;
            veicReboqueProp.xNome = veicReb.NomeProprietario.ToString();
            veicReboqueProp.IE = veicReb.InscricaoEstadualProprietario;

            string tracaoUF = veicReb.UFProprietario; // Propriedade string para porteção do Enum
            if (!Enum.IsDefined(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF))
                throw new Exception("UF do proprietário do reboque inválido!");
            veicReboqueProp.UF = (Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf)Enum.Parse(typeof(Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.TUf), tracaoUF);

            string itemTipoProp = string.Format("Item{0}", veicReb.TipoProprietario.ToString());
            if (!Enum.IsDefined(typeof(rodoVeicReboquePropTpProp), itemTipoProp))
                throw new Exception("Tipo do proprietário do reboque inválido!");
            veicReboqueProp.tpProp = (rodoVeicReboquePropTpProp)Enum.Parse(typeof(rodoVeicReboquePropTpProp), itemTipoProp);

            return veicReboqueProp;
        }

        /// <summary>
        /// Produces at most one CIOT entry, and only when Rodo_CIOT is filled. The CIOT is padded
        /// to 12 characters, so "12345" gives "000000012345". The responsible party uses the CNPJ
        /// when present, otherwise the CPF.
        /// </summary>
        private rodoInfANTTInfCIOT[] CriarTag_RodoInfANTTInfCIOT(MDFe entMdfe)
        {
            if (!string.IsNullOrEmpty(entMdfe.Rodo_CIOT))
            {
                var infCIOTs = new List<rodoInfANTTInfCIOT>();

                var itemInfCIOT = new rodoInfANTTInfCIOT();
                infCIOTs.Add(itemInfCIOT);

                itemInfCIOT.CIOT = entMdfe.Rodo_CIOT.PadLeft(12, '0');

                if (!string.IsNullOrEmpty(entMdfe.Rodo_ResponsavelCIOT_CNPJ))
                {
                    itemInfCIOT.ItemElementName = Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.ItemChoiceType.CNPJ;
                    itemInfCIOT.Item = entMdfe.Rodo_ResponsavelCIOT_CNPJ.PadLeft(14, '0');
                }
                else
                {
                    itemInfCIOT.ItemElementName = Jalritor.MDF_e.Schemas.leiauteModalRodoviario_v3_00.ItemChoiceType.CPF;
                    itemInfCIOT.Item = entMdfe.Rodo_ResponsavelCIOT_CPF.PadLeft(11, '0');
                }

                return infCIOTs.ToArray();
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Creates at most one contratante, when either document is filled; the CNPJ wins when both
        /// are present.
        /// </summary>
        private rodoInfANTTInfContratante[] CriarTag_RodoInfANTTInfContratante(MDFe entMdfe)
        {
            if (!string.IsNullOrEmpty(entMdfe.Rodo_Contratante_CNPJ) || !string.IsNullOrEmpty(entMdfe.Rodo_Contratante_CPF))
            {
                var contratantes = new List<rodoInfANTTInfContratante>();

                var itemContratante = new rodoInfANTTInfContratante();
                contratantes.Add(itemContratante);

                if (!string.IsNullOrEmpty(entMdfe.Rodo_Contratante_CNPJ))
                {
                    itemContratante.ItemElementName = ItemChoiceType2.CNPJ;
                    itemContratante.Item = entMdfe.Rodo_Contratante_CNPJ.PadLeft(14, '0');
                }
                else
                {
                    itemContratante.ItemElementName = ItemChoiceType2.CPF;
                    itemContratante.Item = entMdfe.Rodo_Contratante_CPF.PadLeft(11, '0');
                }

                return contratantes.ToArray();
            }
            else
            {
                return null;
            }
        }

        #endregion

        /// <summary>
        /// Copies contact data from a ResponsavelTecnico built from the entity. idCSRT and hashCSRT
        /// are written only when its CSRT is non-empty, and the CSRT value itself is not placed in
        /// the tag.
        /// </summary>
        private TRespTec CriarTag_TMDFeInfMDFeinfRespTec( MDFe entMdfe)
        {
            var infRespTec = new TRespTec();
            ResponsavelTecnico responsavelTecnico = new ResponsavelTecnico(entMdfe);
            infRespTec.CNPJ = responsavelTecnico.CNPJ;
            infRespTec.xContato = responsavelTecnico.Contato;
            infRespTec.email = responsavelTecnico.Email;
            infRespTec.fone = responsavelTecnico.Fone;

            // As tags de CSRT não são de preenchimento obrigatório
            if (!string.IsNullOrEmpty(responsavelTecnico.CSRT))
            {
                infRespTec.idCSRT = responsavelTecnico.IdCSRT;
                infRespTec.hashCSRT = responsavelTecnico.HashCSRT;
            }

            return infRespTec;
        }

        /// <summary>
        /// Computes the QR code text from the entity and the certificate. GerarMDFe calls this
        /// after the access key is stored on the entity and copies the result back into
        /// InfoSup_QrCode.
        /// </summary>
        private TMDFeInfMDFeSupl CriarTag_TMDFeInfMDFeSupl(MDFe entMdfe, X509Certificate2 certificado)
        {
            var infMdfeSupl = new TMDFeInfMDFeSupl();
            QRCodeHelper qrCodeHelper = new QRCodeHelper();
            string qrCodeMDFe = qrCodeHelper.CalcularValorQRCode(entMdfe, certificado); // Obrigatório
            infMdfeSupl.qrCodMDFe = qrCodeMDFe;

            return infMdfeSupl;
        }
        #endregion
        #endregion
    }
}
