/*
 * Builds, signs, saves and transmits an EFD-Reinf exclusion event (evtExclusao), then reads the
 * tax authority's reply back into the same Reinf object. EnviarEvento checks the certificate and
 * picks the layout. Layout "2" uses the asynchronous flow: it sends a lot, gets a protocol and
 * polls ConsultarProcessamentoProtocolo up to three times. Any other layout takes the synchronous
 * v1 flow and parses the answer at once. Both flows write results into the shared Reinf fields:
 * Motivo, IdLote, XmlEnvio, XmlRetEnvio and evtExclusao.ID/retEventos. They also file the sent lot
 * and the reply under folders taken from Patch_Arquivos.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;
using System.Threading;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Holds no field besides xmlHelper, so each EnviarEvento call works only on the Reinf instance
    /// it receives. It creates new Transmissao objects per request.
    /// </summary>
    public class Exclusao
    {

        /// <summary>
        /// Used by both send methods to strip namespaces, save files and build file names.
        /// GerarReinf, GerarReinf_V1 and the return parsers create local XmlHelper instances of
        /// their own instead.
        /// </summary>
        XmlHelper xmlHelper = new XmlHelper();

        public Exclusao() { }
        /// <summary>
        /// Entry point. It returns the same Reinf it was given, filled in with the outcome.
        /// Business-rule failures come back as text in Motivo, while any other exception type
        /// reaches the caller.
        /// </summary>
        public Reinf EnviarEvento(Reinf reinf, X509Certificate2 certificado)
        {
            // This check sits outside the try, so an expired certificate throws
            // RegraDeNegocioException to the caller rather than being turned into a Motivo
            // message.
            if (certificado.GetExpirationDateString().Date() < DateTime.Now)
                throw new RegraDeNegocioException($"Certificado Vencido em {certificado.GetExpirationDateString()}");

            // Only the exact value "2" selects the asynchronous layout. Any other value, such as
            // "1", goes to EnviarEvento_V1.
            try
            {
                //VALIDA LEIAUTE DO REINF
                if ((reinf.VersaoLeiaute.Equals("2")))
                    EnviarEvento_V2(reinf, certificado);
                else EnviarEvento_V1(reinf, certificado);
            }
            catch (RegraDeNegocioException ex)
            {
                // Replaces whatever Motivo held before. When the throw comes after transmission,
                // the reply-filing steps at the end of the send method are skipped, so no return
                // file is written for that call.
                reinf.Motivo = "Erro:" + ex.Message;
            }

            // Callers can use either this return value or their own reference, since both point to
            // the same object.
            return reinf;
        }

        #region VERSAO2

        /// <summary>
        /// Order matters here. GerarReinf sets reinf.IdLote before the lot is built, so the lot's
        /// Id and file names both use the event's id. The lot is saved to disk before schema
        /// validation, so a lot that fails ValidarXMLEnvioLoteExclusao still leaves an envio file
        /// behind.
        /// </summary>
        private void EnviarEvento_V2(Reinf reinf, X509Certificate2 certificado)
        {
            // Resolves the envio, return and error folders from the initial date and the chosen
            // save path. Every SalvarXML call below uses them.
            var patch_Arquivos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // The base address depends on the environment type converted to a byte. The reception
            // path is the same for every lot.
            var urlRetornada = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            var ApiUrl = WebServiceURL.RetornaApiURLRecepcaoAssincrono();

            // Serializes the bare exclusion event and also writes its id into reinf.IdLote as a
            // side effect.
            var reinfAserEnviado = GerarReinf(reinf);

            // Signs the evtExclusao element with the certificate. Only the signed document's root
            // element goes into the lot below.
            var xmlEnvio = AssinarXML.AssinarXml(reinfAserEnviado, "evtExclusao", certificado);

            // The v2 lot carries the contributor's inscription type and number alongside a single
            // event. The lot therefore always holds exactly one TArquivoReinf.
            var loteReinf = new Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf()
            {

                envioLoteEventos = new Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventos()
                {

                    ideContribuinte = new Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte()
                    {
                        nrInsc = reinf.Contribuinte_nrInscricao,
                        tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao)
                    },

                    eventos = new Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos()
                    {
                        evento =
                        new List<Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf>()
                        {
                            new Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf()
                            {
                                // Embeds the signed event element directly, so its signature
                                // travels unchanged inside the lot.
                                Any = xmlEnvio.DocumentElement,
                                Id = reinf.IdLote.ToString()
                            }
                        }.ToArray(),
                    }
                }
            };

            // Serializing adds namespace declarations. The next line reloads the document from the
            // namespace-free text that RemoverNameSpaceXML returns.
            var xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize(loteReinf, null);

            xmlDoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDoc));
            // SalvarXML's return value becomes reinf.XmlEnvio. The ev9000_env prefix combined with
            // IdLote forms the file name.
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlDoc, patch_Arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev9000_env), reinf);

            // Validation runs on the same namespace-stripped document that is transmitted.
            UtilReinf.ValidarXml.ValidarXMLEnvioLoteExclusao(xmlDoc);

            var transmissao = new Transmissao();
            // Posts the lot to the base URL plus the reception path. The reply document is parsed
            // and later filed as either a success or an error.
            var retorno = transmissao.Transmitir(xmlDoc, certificado, urlRetornada, ApiUrl);

            // Reads the reception reply into reinf, including ProtocoloEnvioLote. The reinf
            // reference is passed by ref.
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, retorno);

            // Without a protocol there is nothing to poll. Motivo then keeps whatever
            // RetornoEnvioLote wrote, which decides the filing below.
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                // The lot document is passed so the poller can extract the sent event matching
                // each returned id.
                ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlDoc);
            }


            // A Motivo containing "SUCESSO" (polling writes "@<description>: <event id>") files the
            // response under the success folder and stores it in XmlRetEnvio. Any other Motivo
            // sends it to the error folder, and XmlRetEnvio is left unchanged.
            if (reinf.Motivo?.Contains("SUCESSO") == true)
            {
                // Only this branch updates reinf.XmlRetEnvio. The error branch saves the file but
                // discards the return value.
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(retorno, patch_Arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev9000_env_ret), null);
            }
            else
            {
                xmlHelper.SalvarXML(retorno, patch_Arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev9000_env_ret), null);
            }
        }

        /// <summary>
        /// Polls the protocol's status. There are at most three queries, and each one waits 3
        /// seconds first. Example: replies with cdResposta 1, 1, 1 give three queries and about 9 s
        /// of blocking. A first reply of 2 stops after one query. Exceptions from the parser end
        /// the loop and propagate to the caller.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            var urlRetornada = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));

            // The query path is built from the protocol, so reinf.ProtocoloEnvioLote must already
            // be set.
            var ApiUrl = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            for (int Contador = 1; Contador <= 3; Contador++)
            {

                // Thread.Sleep blocks the calling thread. The wait comes before each query,
                // including the first.
                Thread.Sleep(3000);

                var transmissao = new Transmissao();

                var xmlRetorno = transmissao.ConsultarProtocoloLote(certificado, urlRetornada, ApiUrl);

                // Rewrites reinf.Motivo on every pass, so only the last reply's text survives.
                var retornoProcesso = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, xmlRetorno);

                // Setting the counter past the limit ends the loop. Only a cdResposta of 1 leads
                // to another query.
                if (retornoProcesso != 1)
                    Contador = 4;
            }
        }

        /// <summary>
        /// Builds the v2 evtExclusao document from reinf.evtExclusao.ID and the three child blocks,
        /// without a signature. The caller signs it afterwards.
        /// </summary>
        private XmlDocument GerarReinf(Reinf reinf)
        {

            var loteEvento = new Schemas.v2_01_02.evtExclusao.Reinf()
            {
                evtExclusao = new Schemas.v2_01_02.evtExclusao.ReinfEvtExclusao()
                {
                    id = reinf.evtExclusao.ID
                }
            };
            // From here on, IdLote equals the event id. The lot Id and file names in
            // EnviarEvento_V2 depend on this assignment.
            reinf.IdLote = loteEvento.evtExclusao.id;

            loteEvento.evtExclusao.ideContri = CriarTag_ReinfEvtExclusaoIdeContri(reinf);
            loteEvento.evtExclusao.ideEvento = CriarTag_ReinfEvtExclusaoIdeEvento(reinf);
            loteEvento.evtExclusao.infoExclusao = CriarTag_ReinfEvtInfoExclusao(reinf);

            // The serializer emits namespaces, and these are removed before signing by reloading
            // from RemoverNameSpaceXML's output.
            var xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize(loteEvento, null);

            var xmlHelper = new XmlHelper();
            xmlDoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDoc));

            return xmlDoc;

        }

        /// <summary>
        /// Fills the contributor block from the inscription type and number.
        /// </summary>
        private Schemas.v2_01_02.evtExclusao.ReinfEvtExclusaoIdeContri CriarTag_ReinfEvtExclusaoIdeContri(Reinf reinf)
        {
            var ideContri = new Schemas.v2_01_02.evtExclusao.ReinfEvtExclusaoIdeContri();
            // Convert.ToByte throws an exception when the value is outside 0–255 or cannot be read
            // as a number. That exception is not a RegraDeNegocioException, so it escapes
            // EnviarEvento.
            ideContri.tpInsc = Convert.ToByte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            return ideContri;
        }

        /// <summary>
        /// Identifies which earlier event is being excluded: its type, receipt number and
        /// assessment period.
        /// </summary>
        private Schemas.v2_01_02.evtExclusao.ReinfEvtExclusaoInfoExclusao CriarTag_ReinfEvtInfoExclusao(Reinf reinf)
        {
            var infoExclusao = new Schemas.v2_01_02.evtExclusao.ReinfEvtExclusaoInfoExclusao();
            var exclusaoEvento = new ExclusaoEvento();
            exclusaoEvento = reinf.evtExclusao;

            // Prepends the event family letter. For example, tpEvento "2010" becomes "R-2010".
            infoExclusao.tpEvento = $"{"R-"}{exclusaoEvento.tpEvento}";
            infoExclusao.nrRecEvt = exclusaoEvento.nrReciboEvento;

            infoExclusao.perApur = exclusaoEvento.perApuracao;

            return infoExclusao;
        }

        /// <summary>
        /// Fills environment, emission process and process version. The first two are converted to
        /// bytes through ConversorHelper.
        /// </summary>
        private Schemas.v2_01_02.evtExclusao.ReinfEvtExclusaoIdeEvento CriarTag_ReinfEvtExclusaoIdeEvento(Reinf reinf)
        {
            var ideEvento = new Schemas.v2_01_02.evtExclusao.ReinfEvtExclusaoIdeEvento();
            ideEvento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso.ToString();
            return ideEvento;
        }

        /// <summary>
        /// Parses one query reply. Returns cdResposta: 2 or 3 walks the per-event results and fills
        /// reinf, 1 returns without throwing so the poller asks again, and anything else throws. It
        /// sets reinf.Motivo to MotivoFalha followed by the accumulated occurrence log.
        /// </summary>
        int ProcessarRetornoConsultaLoteProtocolo(ref Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            // A reply with no content stops here with a business-rule error, which EnviarEvento
            // turns into Motivo.
            if (xmlRetorno.InnerXml.ToString() == string.Empty) { throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!"); }

            string MotivoFalha = "";
            var xmlHelper = new XmlHelper();

            // Deserializes into the asynchronous return schema. The status and event list are read
            // from retornoLoteEventosAssincrono.
            var retornoEvento = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);

            var retornoLoteAssincrono = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();

            retornoLoteAssincrono = retornoEvento.retornoLoteEventosAssincrono;

            var status = new Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();

            status = retornoLoteAssincrono.status;

            var LogErroReinf = string.Empty;

            // Codes 2 and 3 are the only ones that carry per-event results here. Each is compared
            // after converting to int and back to text.
            if (ConversorHelper.Int(status.cdResposta).ToString().Equals("2") ||
                ConversorHelper.Int(status.cdResposta).ToString().Equals("3"))
            {
                // With no retornoEventos element, MotivoFalha and LogErroReinf both stay empty, so
                // Motivo becomes "" and the reply is filed as an error.
                if (retornoEvento.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    var retornoEventos = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();

                    retornoEventos = retornoLoteAssincrono.retornoEventos;

                    if (retornoEventos.evento.Count() > 0)
                    {
                        foreach (var retornoEvents in retornoEventos.evento)
                        {
                            // Each event's return is copied into its own XmlDocument, so tag
                            // searches only look inside that event.
                            var xmlEvento = retornoEvents.retornoEvento;

                            var arqXml = new XmlDocument();

                            arqXml.LoadXml(xmlEvento.OuterXml);

                            // A return containing evtTotal uses the totalizer schema. Otherwise
                            // one containing evtRet uses the 9005 schema, and returns with neither
                            // element are ignored.
                            if (arqXml.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                var retornoTotalizador = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v2_01_02.retornoTotalizadorEvento.Reinf>(arqXml);

                                var retornoTotalizadorEvento = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal();
                                retornoTotalizadorEvento = retornoTotalizador.evtTotal;

                                var ideRecRetorno = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = retornoTotalizadorEvento.ideRecRetorno;

                                var status1 = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus();
                                status1 = ideRecRetorno.ideStatus;

                                // cdRetorno 1 records occurrences without touching MotivoFalha.
                                // Codes 0 and 2 overwrite MotivoFalha, so with several events the
                                // last such event decides it.
                                if (status1.cdRetorno == 1)
                                {
                                    var regOcorrs = new List<Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();


                                    regOcorrs = status1.regOcorrs.ToList();

                                    // Joins occurrences as "code-description" separated by
                                    // newlines. For example, two occurrences A/x and B/y give
                                    // "A-x\nB-y".
                                    var strSB1 = "";

                                    foreach (var regOcor in regOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(strSB1))
                                            strSB1 += "\n";
                                        strSB1 += $"{regOcor.codResp}-{regOcor.dscResp}";
                                    }

                                    if (strSB1.Length > 0)
                                        LogErroReinf = $"{LogErroReinf}@Erro:{retornoEvents.Id}\n {strSB1}";

                                    var infoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEv = retornoTotalizadorEvento.infoRecEv;

                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    // Extracts the sent and returned fragments whose "Id"
                                    // attribute matches the returned event id. The v2 schema uses
                                    // the capitalized attribute name.
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");

                                    // Overwrites the event id and result on reinf. If several
                                    // events are returned, the last one processed wins.
                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;
                                }

                                else if (status1.cdRetorno == 0)
                                {
                                    // This value is replaced a few lines below by the
                                    // "@description: id" form, which is what reaches Motivo.
                                    MotivoFalha = status1.descRetorno;

                                    var infoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEv = retornoTotalizadorEvento.infoRecEv;

                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    retornos.nrRecArqBase = infoRecEv.nrRecArqBase;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;

                                    // This "@<description>: <id>" text is what EnviarEvento_V2
                                    // searches for "SUCESSO".
                                    MotivoFalha = $"@{status1.descRetorno}: {infoRecEv.idEv}";
                                }
                                else if (status1.cdRetorno == 2)
                                {
                                    // As in the code 0 branch, the final Motivo text is set below.
                                    // This branch records the entry protocol number (nrProtEnt)
                                    // instead of nrRecArqBase.
                                    MotivoFalha = status1.descRetorno;

                                    var infoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEv = retornoTotalizadorEvento.infoRecEv;

                                    var infototal = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infototal = retornoTotalizadorEvento.infoTotal;

                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    retornos.nrProtEnt = infoRecEv.nrProtEntr;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;

                                    MotivoFalha = $"@{status1.descRetorno}: {infoRecEv.idEv}";
                                }
                            }
                            else if (arqXml.GetElementsByTagName("evtRet").Count > 0)
                            {
                                // The evtRet reply is deserialized with the 9005 totalizer schema.
                                // Its fields mirror the evtTotal branch.
                                var retornoTotalizador = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v2_01_02.retornoTotalizadorEvento9005.Reinf>(arqXml);

                                var retornoTotalizadorEvento = new Schemas.v2_01_02.retornoTotalizadorEvento9005.ReinfEvtRet();
                                retornoTotalizadorEvento = retornoTotalizador.evtRet;

                                var ideRecRetorno = new Schemas.v2_01_02.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetorno();
                                ideRecRetorno = retornoTotalizadorEvento.ideRecRetorno;

                                var status1 = new Schemas.v2_01_02.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetornoIdeStatus();
                                status1 = ideRecRetorno.ideStatus;

                                // Read once before the status check, because all three branches
                                // below need it.
                                var infoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento9005.ReinfEvtRetInfoRecEv();
                                infoRecEv = retornoTotalizadorEvento.infoRecEv;

                                if (status1.cdRetorno == 1)
                                {
                                    var regOcorrs = new List<Schemas.v2_01_02.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetornoIdeStatusRegOcorrs>();

                                    regOcorrs = status1.regOcorrs.ToList();

                                    var strSB1 = "";

                                    foreach (var regOcor in regOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(strSB1))
                                            strSB1 += "\n";
                                        strSB1 += $"{regOcor.codResp}-{regOcor.dscResp}";
                                    }

                                    if (strSB1.Length > 0)
                                        LogErroReinf = $"{LogErroReinf}@Erro:{retornoEvents.Id}\n {strSB1}";

                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;
                                }
                                else if (status1.cdRetorno == 0)
                                {
                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    retornos.nrRecArqBase = infoRecEv.nrRecArqBase;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;

                                    // Sets the same "@description: id" form as the evtTotal
                                    // branch, so filing treats both reply kinds alike.
                                    MotivoFalha = $"@{status1.descRetorno}: {infoRecEv.idEv}";
                                }
                                else if (status1.cdRetorno == 2)
                                {
                                    MotivoFalha = status1.descRetorno;
                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;

                                    MotivoFalha = $"@{status1.descRetorno}: {infoRecEv.idEv}";
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Any listed occurrence aborts with the first one's code and description, even
                // when cdResposta is 1.
                if (status.ocorrencias != null)
                {
                    var ocorrencias = status.ocorrencias;
                    throw new RegraDeNegocioException($"{ocorrencias[0].codigo}-{ocorrencias[0].descricao}");
                }

                // For code 1 this "Erro: 1-..." text becomes Motivo and polling continues. If all
                // three passes return 1, this text remains in Motivo and decides the filing.
                MotivoFalha = $"Erro: {status.cdResposta}-{status.descResposta}";

                if (status.cdResposta != (short)1)
                {
                    throw new RegraDeNegocioException(MotivoFalha);
                }
            }

            reinf.Motivo = MotivoFalha + LogErroReinf;
            // The poller reads this value to decide whether to query again.
            return status.cdResposta;
        }

        #endregion

        #region VERSAO1

        /// <summary>
        /// Synchronous v1 flow. It sends a lot without a contributor block to an address chosen
        /// from reinf and parses the reply at once with no protocol polling. As in v2,
        /// GerarReinf_V1 must run first so that IdLote is set before the lot and file names use it.
        /// </summary>
        private void EnviarEvento_V1(Reinf reinf, X509Certificate2 certificado)
        {
            var patch_Arquivos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // DefineURL picks the address from the whole reinf object, unlike v2, which builds it
            // from the environment type and a fixed path.
            var urlRetornada = WebServiceURL.DefineURL(reinf);

            var reinfAserEnviado = GerarReinf_V1(reinf);

            var xmlEnvio = AssinarXML.AssinarXml(reinfAserEnviado, "evtExclusao", certificado);

            // The v1 lot holds only the event list, here a single signed event under the lowercase
            // id attribute.
            var loteReinf = new Schemas.v1_05_01.envioLoteEventos.Reinf()
            {
                loteEventos = new Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos()
                {
                    evento = new List<Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf>()
                    {
                        new Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf()
                        {
                            Any = xmlEnvio.DocumentElement,
                            id = reinf.IdLote.ToString()
                        }
                    }.ToArray()
                }
            };

            var xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize(loteReinf, null);

            xmlDoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDoc));
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlDoc, patch_Arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev9000_env), reinf);

            UtilReinf.ValidarXml.ValidarXMLEnvioLoteExclusao(xmlDoc);

            var transmissao = new Transmissao();
            // This overload takes no API path, so the v1 endpoint is fully described by
            // urlRetornada.
            var retorno = transmissao.Transmitir(xmlDoc, certificado, urlRetornada);

            // Fills reinf directly. Reinf is a reference type, so no ref is needed for the caller
            // to see Motivo and evtExclusao change.
            ProcessarRetorno_V1(reinf, xmlDoc, retorno);

            // v1 requires Motivo to equal exactly "SUCESSO", whereas v2 accepts any Motivo
            // containing it.
            if (reinf.Motivo == "SUCESSO")
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(retorno, patch_Arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev9000_env_ret), null);
            }
            else
            {
                xmlHelper.SalvarXML(retorno, patch_Arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev9000_env_ret), null);
            }
        }

        /// <summary>
        /// Same construction as GerarReinf, but built on the v1_05_01 classes. It also sets
        /// reinf.IdLote to the event id.
        /// </summary>
        private XmlDocument GerarReinf_V1(Reinf reinf)
        {

            var loteEvento = new Schemas.v1_05_01.evtExclusao.Reinf()
            {
                evtExclusao = new Schemas.v1_05_01.evtExclusao.ReinfEvtExclusao()
                {
                    id = reinf.evtExclusao.ID
                }
            };
            reinf.IdLote = loteEvento.evtExclusao.id;

            loteEvento.evtExclusao.ideContri = CriarTag_ReinfEvtExclusaoIdeContri_V1(reinf);
            loteEvento.evtExclusao.ideEvento = CriarTag_ReinfEvtExclusaoIdeEvento_V1(reinf);
            loteEvento.evtExclusao.infoExclusao = CriarTag_ReinfEvtInfoExclusao_V1(reinf);

            var xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize(loteEvento, null);

            var xmlHelper = new XmlHelper();
            xmlDoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDoc));

            return xmlDoc;

        }

        /// <summary>
        /// v1 contributor block. Convert.ToByte has the same range and format limits as in the v2
        /// version.
        /// </summary>
        private Schemas.v1_05_01.evtExclusao.ReinfEvtExclusaoIdeContri CriarTag_ReinfEvtExclusaoIdeContri_V1(Reinf reinf)
        {
            var ideContri = new Schemas.v1_05_01.evtExclusao.ReinfEvtExclusaoIdeContri();
            ideContri.tpInsc = Convert.ToByte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            return ideContri;
        }

        /// <summary>
        /// Fills the excluded event's type, receipt and period for v1. tpEvento gets the same "R-"
        /// prefix.
        /// </summary>
        private Schemas.v1_05_01.evtExclusao.ReinfEvtExclusaoInfoExclusao CriarTag_ReinfEvtInfoExclusao_V1(Reinf reinf)
        {
            var infoExclusao = new Schemas.v1_05_01.evtExclusao.ReinfEvtExclusaoInfoExclusao();
            var exclusaoEvento = new ExclusaoEvento();
            exclusaoEvento = reinf.evtExclusao;

            infoExclusao.tpEvento = $"{"R-"}{exclusaoEvento.tpEvento}";
            infoExclusao.nrRecEvt = exclusaoEvento.nrReciboEvento;

            infoExclusao.perApur = exclusaoEvento.perApuracao;

            return infoExclusao;
        }

        private Schemas.v1_05_01.evtExclusao.ReinfEvtExclusaoIdeEvento CriarTag_ReinfEvtExclusaoIdeEvento_V1(Reinf reinf)
        {
            var ideEvento = new Schemas.v1_05_01.evtExclusao.ReinfEvtExclusaoIdeEvento();
            // The v1 schema takes the environment as UInt32, so Convert.ToUInt32 is used here
            // instead of the byte conversion used in v2.
            ideEvento.tpAmb = Convert.ToUInt32(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso.ToString();
            return ideEvento;
        }

        /// <summary>
        /// Parses the synchronous v1 reply. It throws on any lot status other than "0", then walks
        /// the evtTotal returns and writes the outcome into reinf. Event returns without evtTotal
        /// are ignored.
        /// </summary>
        void ProcessarRetorno_V1(Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string MotivoFalha = "";

            // An empty reply ends with a business-rule error, which EnviarEvento stores in Motivo.
            if (xmlRetorno.InnerXml.ToString() == string.Empty) { throw new RegraDeNegocioException("Arquivo de retorno está vazio"); }

            var xmlHelper = new XmlHelper();

            var retornoEvento = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v1_05_01.retornoLoteEventos.Reinf>(xmlRetorno);

            var retornoLoteEventos = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos();

            retornoLoteEventos = retornoEvento.retornoLoteEventos;

            var status = new Schemas.v1_05_01.retornoLoteEventos.TStatus();

            status = retornoLoteEventos.status;

            // The status code is compared as text, so only the exact string "0" counts as
            // accepted.
            if (status.cdStatus == "0")
            {
                var retornoEventos = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos();

                retornoEventos = retornoLoteEventos.retornoEventos;

                var arqTArquivo = new List<Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf>();

                if (retornoEventos.evento.Count() > 0)
                {
                    arqTArquivo = retornoEventos.evento.ToList();

                    if (arqTArquivo.Count > 0)
                    {
                        foreach (var arq in arqTArquivo)
                        {
                            var xmlEvento = arq.Any;

                            var arqXml = new XmlDocument();

                            arqXml.LoadXml(xmlEvento.OuterXml);
                            if (arqXml.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                var retornoTotalizador = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v1_05_01.retornoTotalizadorEvento.Reinf>(arqXml);

                                var retornoTotalizadorEvento = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal();
                                retornoTotalizadorEvento = retornoTotalizador.evtTotal;

                                var ideRecRetorno = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = retornoTotalizadorEvento.ideRecRetorno;

                                var status1 = new Schemas.v1_05_01.retornoTotalizadorEvento.TStatus();
                                status1 = ideRecRetorno.ideStatus;

                                // Codes 0 and 2 set MotivoFalha to the bare description. Code 1
                                // appends "Erro:<id>\n <occurrences>" with no leading "@". Because
                                // of the appended error text, a code 1 event keeps Motivo from
                                // equalling "SUCESSO".
                                if (status1.cdRetorno == 1)
                                {
                                    List<Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias> regOcorrs = new List<Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    regOcorrs = status1.regOcorrs.ToList();

                                    StringBuilder strSB1 = new StringBuilder();

                                    foreach (var regOcor in regOcorrs)
                                    {
                                        if (strSB1.Length > 0)
                                            strSB1.Append("\n");
                                        strSB1.Append($"{regOcor.codResp}-{regOcor.dscResp}");
                                    }
                                    // Appends to whatever MotivoFalha holds, so earlier
                                    // descriptions and errors stay in front.
                                    if (strSB1.Length > 0)
                                        MotivoFalha = $"{MotivoFalha}Erro:{arq.id}\n {strSB1.ToString()}";

                                    var infoRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEv = retornoTotalizadorEvento.infoRecEv;

                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.tpEv = infoRecEv.tpEv;

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    // v1 fragments are matched on the lowercase "id" attribute,
                                    // unlike the "Id" used in v2.
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "id");

                                    reinf.evtExclusao.retEventos = retornos;

                                }
                                else if (status1.cdRetorno == 0)
                                {
                                    // The description is stored unchanged. It becomes Motivo and
                                    // must equal "SUCESSO" exactly for the success folder.
                                    MotivoFalha = status1.descRetorno;

                                    var infoRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEv = retornoTotalizadorEvento.infoRecEv;

                                    var infototal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infototal = retornoTotalizadorEvento.infoTotal;

                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    // In v1 the base receipt number comes from infoTotal, while
                                    // the v2 parser takes it from infoRecEv.
                                    retornos.nrRecArqBase = infototal.nrRecArqBase;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "id");

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;

                                }
                                else if (status1.cdRetorno == 2)
                                {
                                    MotivoFalha = status1.descRetorno;

                                    var infoRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEv = retornoTotalizadorEvento.infoRecEv;

                                    var infototal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infototal = retornoTotalizadorEvento.infoTotal;

                                    var retornos = new Retornos();

                                    retornos.codRetorno = status1.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    // Code 2 records the entry protocol number in place of the
                                    // base receipt.
                                    retornos.nrProtEnt = infoRecEv.nrProtEntr;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "id");

                                    reinf.evtExclusao.ID = infoRecEv.idEv.ToString();
                                    reinf.evtExclusao.retEventos = retornos;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Any non-"0" status aborts with the reply's description. EnviarEvento then stores
                // "Erro:" plus that text in Motivo, and no return file is saved.
                throw new RegraDeNegocioException(status.descRetorno);
            }
            // Written even when no event matched. An empty string in that case sends the reply to
            // the error folder.
            reinf.Motivo = MotivoFalha;
        }



        #endregion
    }
}
