/*
 * Sends a period-reopening event (evtReabreEvPer) for one taxpayer to the Reinf web service and
 * records the outcome on the caller's Reinf object. EnviarEvento rejects an expired certificate
 * and then picks one of two paths. Layout "2" sends an asynchronous batch and then polls for the
 * result using a protocol number. Any other layout sends a synchronous batch and reads the reply
 * at once. Each path builds the unsigned event from Reinf fields, signs its evtReabreEvPer
 * element, wraps it as the only item of a batch, strips namespaces, saves the batch to disk,
 * validates it and transmits it. Reply parsing reads the evtTotal totalizer of each returned
 * event, fills evtAbertura.ID, evtAbertura.retEventos and Motivo, and the word "SUCESSO" in Motivo
 * decides which folder receives the saved reply.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Xml;
using Jalritor.EFDReinf.Schemas.v1_05_01.evtReabreEvPer;
using Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento;
using System.Security.Cryptography.X509Certificates;
using Reinf = Jalritor.EFDReinf.Entidade.Reinf;
using ReinfEvtReabreEvPer = Jalritor.EFDReinf.Schemas.v2_01_02.evtReabreEvPer.ReinfEvtReabreEvPer;
namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Instances hold only an XmlHelper. All per-call state travels in the Reinf object passed in,
    /// which is changed in place rather than copied.
    /// </summary>
    public class Abertura
    {
        /// <summary>
        /// Shared by both send paths for stripping namespaces, building file names and saving the
        /// batch and reply files. The generators and reply parsers create their own local helper
        /// instead.
        /// </summary>
        private XmlHelper xmlHelper = new XmlHelper();
        
        #region   EVENTO_2098_ABERTURA
        /// <summary>
        /// Envia o evento de Reabertura de Período (R-2098) no leiaute 2 ou no leiaute 1, conforme a versão do leiaute,
        /// e registra o retorno no objeto Reinf.
        /// </summary>
        public Reinf EnviarEvento(Reinf reinf, X509Certificate2 certificado)
        {
            // The expiration date is read as a string, converted, and compared with local time.
            // This check sits outside the try below, so the RegraDeNegocioException it throws
            // reaches the caller instead of being turned into Motivo.
            if (Evvavex.Util.ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
            {
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
            }

            try
            {
                // Only the exact text "2" selects the asynchronous layout; every other value, such
                // as "1" or an empty string, takes the V1 path.
                if (reinf.VersaoLeiaute.Equals("2"))
                    EnviarEvento_V2(reinf, certificado);
                else
                    EnviarEvento_V1(reinf, certificado);
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are absorbed here, as a Motivo such as
                // "Erro:<message>". Other exception types raised by either path propagate to the
                // caller unchanged.
                reinf.Motivo = "Erro:" + ex.Message;
            }

            // Returns the same instance it received, now carrying the XML texts, the return data
            // and Motivo set along the way.
            return reinf;

        }
        /// <summary>
        /// Sends one event as an asynchronous batch. If a protocol comes back, it polls for the
        /// result, then files the reply as a success or an error.
        /// </summary>
        private void EnviarEvento_V2(Reinf reinf, X509Certificate2 certificado)
        {

            // Supplies the destination folders for the sent batch, the successful reply and the
            // error reply, all derived from DataInicial and Path_Salvar.
            Patch_Arquivos patch_Arquivos = new Patch_Arquivos(reinf.DataInicial,reinf.Path_Salvar);

            // The environment type, converted to a byte, selects the base URL. The reception API
            // path is appended to it at transmission.
            string urlRecepcaoLoteASync = WebServiceURL.RetornaBaseURLAssincrono(Evvavex.Util.ConversorHelper.Byte((decimal)reinf.Evento_tipoAmbiente));
            string apiRecepcaoLoteASync = WebServiceURL.RetornaApiURLRecepcaoAssincrono();

            // Besides building the XML, GerarReinf copies the event id into reinf.IdLote. It must
            // therefore run before the batch item id and the file names below are set, because
            // both read IdLote.
            var evtReabreEvPer = GerarReinf(reinf);

            // The signature is applied to the evtReabreEvPer element. The signed document's root
            // element is then embedded as-is in the batch.
            XmlDocument evtReabreEvPerSigned = AssinarXML.AssinarXml(evtReabreEvPer, "evtReabreEvPer", certificado);

            EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf reinfEnvioLoteEventos = new EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf();
            EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte ideContribuinte = new EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte();
            ideContribuinte.nrInsc = reinf.Contribuinte_nrInscricao;
            // The contributor identification is repeated at batch level with the same byte
            // conversion used inside the event.
            ideContribuinte.tpInsc = Evvavex.Util.ConversorHelper.Byte((decimal)reinf.Contribuinte_tipoInscricao);

            EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventos envioEventos = new EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventos();
            envioEventos.ideContribuinte = ideContribuinte;

            EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos ListaeventosEnvio = new EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos();
            IList<EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf> evento2098 = new List<EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf>();

            EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf evento = new EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf();
            // Holding the signed element in Any carries the signature inside the batch unchanged
            // by the batch serialization.
            evento.Any = evtReabreEvPerSigned.DocumentElement;
            // The batch item id equals the event id, because IdLote was set from evtAbertura.ID
            // during generation.
            evento.Id = reinf.IdLote.ToString();
            evento2098.Add(evento);


            ListaeventosEnvio.evento = evento2098.ToArray();
            envioEventos.eventos = ListaeventosEnvio;
            reinfEnvioLoteEventos.envioLoteEventos = envioEventos;



            XmlDocument xmlDocLote = Evvavex.Serialization.Xml.XmlHelper.Serialize(reinfEnvioLoteEventos, null);
            
            // This is a second reference to the same document, not a copy. LoadXml replaces its
            // content with the namespace-stripped text, and that stripped form is what gets saved,
            // validated and transmitted.
            XmlDocument xmlDocEnvioLotes = xmlDocLote;
            xmlDocEnvioLotes.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocEnvioLotes));
            // The batch is written to the sending folder before validation runs, so the file
            // exists whatever the validation outcome. The value SalvarXML returns becomes
            // reinf.XmlEnvio.
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlDocEnvioLotes, patch_Arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2098_env), reinf);

            ValidarXml.ValidarXMLEnvioLoteContribuinte(xmlDocEnvioLotes);

            //Transmite
            Transmissao transmissao = new Transmissao();

            // Posts the batch to the base URL combined with the reception API path, signing the
            // request with the same certificate.
            XmlDocument docRetorno = transmissao.Transmitir(xmlDocEnvioLotes, certificado, urlRecepcaoLoteASync, apiRecepcaoLoteASync);
            // Fills reinf from the immediate reception reply; reinf is passed by ref.
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, docRetorno);
            // Polling happens only when the reception step left a non-blank protocol number.
            // Without one, Motivo keeps whatever the reception processing wrote.
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlDocEnvioLotes);
            }
            // Case-sensitive substring test on the final Motivo. An empty reason or any text
            // without "SUCESSO" sends the reply to the error folder, and reinf.XmlRetEnvio is then
            // left unset.
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(docRetorno, patch_Arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2098_env_ret));
            }
            else
            {
                xmlHelper.SalvarXML(docRetorno, patch_Arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2098_env_ret));
            }


        }

        /// <summary>
        /// Polls the batch result up to three times, waiting 3 seconds before each request, so the
        /// thread blocks for at least 9 seconds when all attempts run. Example: a first reply with
        /// code 1 leads to a second request; if that reply has code 2, the loop stops with Motivo
        /// built from the events. If code 1 is still returned on the third attempt, the loop ends
        /// with Motivo "Erro: 1-&lt;description&gt;". Exceptions from the parser end the loop
        /// immediately.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Reinf reinf, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            string urlRecepcaoLoteASync = WebServiceURL.RetornaBaseURLAssincrono(Evvavex.Util.ConversorHelper.Byte((decimal)reinf.Evento_tipoAmbiente));
            // The query path is built from reinf.ProtocoloEnvioLote, so this must run only after
            // the reception reply has set that field.
            string apiRecepcaoLoteASync = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            var count = 1;

            while (count <= 3)
            {
                // The sleep comes before the first query as well, so the service is never asked
                // immediately after reception.
                System.Threading.Thread.Sleep(3000); // Aguarda 3 segundos e consulta novamente                
                // A new Transmissao is created for each attempt; nothing carries over between
                // queries except reinf.
                Transmissao transmissao = new Transmissao();
                XmlDocument docRetornoLoteProtocolo = transmissao.ConsultarProtocoloLote(certificado, urlRecepcaoLoteASync, apiRecepcaoLoteASync);

                var i = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, docRetornoLoteProtocolo);
                // Code 1 is the only value the parser returns without throwing that keeps the loop
                // going. Any other returned code, such as 2 or 3, stops polling at once.
                if (i != 1)
                {
                    break;
                }
                count++;
            }
        }
         
        /// <summary>
        /// Builds the unsigned layout-2 event document and records its id in reinf.IdLote as a side
        /// effect.
        /// </summary>
        private XmlDocument GerarReinf(Reinf reinf)
        {
            EFDReinf.Schemas.v2_01_02.evtReabreEvPer.Reinf evtReabreEvPer = new EFDReinf.Schemas.v2_01_02.evtReabreEvPer.Reinf();
            ReinfEvtReabreEvPer evtReabreEvPerConteudo = new ReinfEvtReabreEvPer();

            evtReabreEvPerConteudo.id = reinf.evtAbertura.ID;
            // reinf.IdLote and the event id become the same value, which later links the batch
            // item, file names and reply lookups to this event.
            reinf.IdLote = evtReabreEvPerConteudo.id;
            evtReabreEvPerConteudo.ideEvento = CriarTag_ReinfEvtReabreEvPerIdeEvento(reinf);
            evtReabreEvPerConteudo.ideContri = CriarTag_ReinfEvtReabreEvPerIdeContri(reinf);
            evtReabreEvPer.evtReabreEvPer = evtReabreEvPerConteudo;


            XmlDocument xmlDocUnSigned = Evvavex.Serialization.Xml.XmlHelper.Serialize(evtReabreEvPer, null);
            XmlHelper xmlHelper = new XmlHelper();
            // Serializing and then reloading the namespace-stripped text means the returned
            // document, which is what gets signed, has no namespace declarations.
            xmlDocUnSigned.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocUnSigned));
            return xmlDocUnSigned;
        }

        private EFDReinf.Schemas.v2_01_02.evtReabreEvPer.ReinfEvtReabreEvPerIdeEvento CriarTag_ReinfEvtReabreEvPerIdeEvento(Reinf reinf)
        {

            EFDReinf.Schemas.v2_01_02.evtReabreEvPer.ReinfEvtReabreEvPerIdeEvento ideEvento = new EFDReinf.Schemas.v2_01_02.evtReabreEvPer.ReinfEvtReabreEvPerIdeEvento();
            // The period of apuração is copied verbatim; no format check happens here.
            ideEvento.perApur = reinf.Evento_periodoApuracao;
            // Environment and emission process are cast to decimal and converted to bytes as the
            // layout-2 classes require. The V1 builder converts the same values to UInt32 instead.
            ideEvento.tpAmb = Evvavex.Util.ConversorHelper.Byte((decimal)reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = Evvavex.Util.ConversorHelper.Byte((decimal)reinf.Evento_processoEmissao);
            // The process version comes from the Reinf object here, while the V1 builder always
            // sends the fixed text "V1.00".
            ideEvento.verProc = reinf.Evento_versaoProcesso.ToString();

            return ideEvento;
        }

        private EFDReinf.Schemas.v2_01_02.evtReabreEvPer.ReinfEvtReabreEvPerIdeContri CriarTag_ReinfEvtReabreEvPerIdeContri(Reinf reinf)
        {

            EFDReinf.Schemas.v2_01_02.evtReabreEvPer.ReinfEvtReabreEvPerIdeContri ideContri = new EFDReinf.Schemas.v2_01_02.evtReabreEvPer.ReinfEvtReabreEvPerIdeContri();
            // The inscription type uses the same decimal-to-byte conversion as the batch header,
            // so both identifications carry the same value.
            ideContri.tpInsc = Evvavex.Util.ConversorHelper.Byte((decimal)reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;

            return ideContri;
        }

        /// <summary>
        /// Interprets one polling reply and returns its cdResposta for the polling loop. Codes 2
        /// and 3 trigger a walk through the returned events. Any other code raises a business-rule
        /// exception when occurrences are present. Code 1 without occurrences sets Motivo to "Erro:
        /// 1-&lt;description&gt;" and returns 1. Every remaining code throws with that same text.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            // An empty reply raises a business-rule exception, which EnviarEvento catches and
            // turns into Motivo.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            // motivo keeps only the latest success text, while motivoEventos accumulates error
            // texts from every failed event. The two are joined at the end.
            string motivo = ""; string motivoEventos = "";
            XmlHelper xmlHelper = new XmlHelper();            
            var returno = Evvavex.Serialization.Xml.XmlHelper.Deserialize<EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);

            EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono retornoEnvio = new EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
            retornoEnvio = returno.retornoLoteEventosAssincrono;

            EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus status = new EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();
            status = retornoEnvio.status;
            // The code is compared by its text form, so only the exact values 2 and 3 count as a
            // finished batch.
            if (status.cdResposta.ToString().Equals("2") || status.cdResposta.ToString().Equals("3"))
            {
                // When a finished batch carries no event list, nothing is recorded, and Motivo
                // ends up empty, which later routes the reply to the error folder.
                if (returno.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    var retornoEventos = new EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    retornoEventos = retornoEnvio.retornoEventos;
                    if (retornoEventos.evento.Count() > 0)
                    {
                        EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento[] evento = retornoEventos.evento;
                        // Each event overwrites evtAbertura.ID and retEventos, so when several
                        // events come back, the last one processed is the one kept.
                        foreach (var eventoUnico in evento)
                        {

                            XmlElement xmlEvento = eventoUnico.retornoEvento;

                            XmlDocument xmlTotalizador = new XmlDocument();
                            // Each returned event element is reloaded into its own document so it
                            // can be searched and deserialized on its own.
                            xmlTotalizador.LoadXml(xmlEvento.OuterXml);

                            // Only events carrying an evtTotal totalizer are interpreted; any
                            // other returned element is skipped silently.
                            if (xmlTotalizador.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                var totalizador = Evvavex.Serialization.Xml.XmlHelper.Deserialize<EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.Reinf>(xmlTotalizador);

                                ReinfEvtTotal retornoTotalizador = new ReinfEvtTotal();
                                retornoTotalizador = totalizador.evtTotal;

                                ReinfEvtTotalIdeRecRetorno ideRecRetorno = new ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = retornoTotalizador.ideRecRetorno;

                                ReinfEvtTotalIdeRecRetornoIdeStatus TStatus = new ReinfEvtTotalIdeRecRetornoIdeStatus();
                                TStatus = ideRecRetorno.ideStatus;

                                // Joins the occurrences as "code-description" lines. Example:
                                // occurrences (A, "x") and (B, "y") give "A-x\nB-y", and
                                // motivoEventos gains "@Erro:<event Id>\n A-x\nB-y". The "@" marks
                                // where each entry starts.
                                if (TStatus.cdRetorno == 1)//Erro com ocorrência
                                {
                                    var regOcorrencia = new List<ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                    regOcorrencia = TStatus.regOcorrs.ToList();
                                    string regOcorrenciaLista = "";
                                    foreach (var ocorrencia in regOcorrencia)
                                    {
                                        if (!string.IsNullOrEmpty(regOcorrenciaLista)) regOcorrenciaLista += "\n";
                                        regOcorrenciaLista += string.Format("{0}-{1}", ocorrencia.codResp, ocorrencia.dscResp);
                                    }
                                    if (regOcorrenciaLista.Length > 0) motivoEventos += "@Erro:" + eventoUnico.Id.ToString() + "\n " + regOcorrenciaLista;

                                    ReinfEvtTotalInfoRecEv infoRecEvento = new ReinfEvtTotalInfoRecEv();
                                    infoRecEvento = retornoTotalizador.infoRecEv;

                                    Retornos retornoXML = new Retornos();
                                    retornoXML.codRetorno = TStatus.cdRetorno;
                                    retornoXML.tpEv = infoRecEvento.tpEv;
                                    // The sent and returned fragments are fetched by passing the
                                    // event id and the attribute name "Id"; the V1 parser passes
                                    // lowercase "id" instead.
                                    retornoXML.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEvento.idEv, "Id");
                                    retornoXML.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEvento.idEv, "Id");

                                    // The event id is replaced with the one reported by the
                                    // service.
                                    reinf.evtAbertura.ID = infoRecEvento.idEv.ToString();
                                    reinf.evtAbertura.retEventos = retornoXML;
                                }
                                else if (TStatus.cdRetorno == 0)//Evento recebido com sucesso
                                {
                                    ReinfEvtTotalInfoRecEv infoRecEvento = new ReinfEvtTotalInfoRecEv();
                                    infoRecEvento = retornoTotalizador.infoRecEv;
                                    Retornos retornoXML = new Retornos();
                                    retornoXML.codRetorno = TStatus.cdRetorno;
                                    retornoXML.dhProcess = infoRecEvento.dhProcess;
                                    retornoXML.hash = infoRecEvento.hash;
                                    retornoXML.tpEv = infoRecEvento.tpEv;

                                    // On success the base receipt number is taken from infoRecEv
                                    // here; the V1 parser reads it from infoTotal.
                                    retornoXML.nrRecArqBase = infoRecEvento.nrRecArqBase;

                                    retornoXML.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEvento.idEv, "Id");
                                    retornoXML.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEvento.idEv, "Id");

                                    reinf.evtAbertura.ID = infoRecEvento.idEv.ToString();
                                    reinf.evtAbertura.retEventos = retornoXML;

                                    // The success text has the form "@<descRetorno>: <idEv>". When
                                    // descRetorno contains "SUCESSO", this text makes the sender
                                    // file the reply as a success.
                                    motivo = "@" + TStatus.descRetorno + ": " + infoRecEvento.idEv;
                                }
                                else if (TStatus.cdRetorno == 2)
                                {
                                    ReinfEvtTotalInfoRecEv infoRecEvento = new ReinfEvtTotalInfoRecEv();
                                    infoRecEvento = retornoTotalizador.infoRecEv;
                                    ReinfEvtTotalInfoTotal infoTotal = new ReinfEvtTotalInfoTotal();
                                    infoTotal = retornoTotalizador.infoTotal;

                                    Retornos retornoXML = new Retornos();
                                    retornoXML.codRetorno = TStatus.cdRetorno;
                                    retornoXML.dhProcess = infoRecEvento.dhProcess;
                                    retornoXML.hash = infoRecEvento.hash;
                                    retornoXML.tpEv = infoRecEvento.tpEv;
                                    // Code 2 stores the entry protocol number instead of a base
                                    // receipt number; otherwise it records the same fields as a
                                    // success.
                                    retornoXML.nrProtEnt = infoRecEvento.nrProtEntr;

                                    retornoXML.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEvento.idEv, "Id");
                                    retornoXML.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEvento.idEv, "Id");

                                    reinf.evtAbertura.ID = infoRecEvento.idEv.ToString();
                                    reinf.evtAbertura.retEventos = retornoXML;
                                    motivo = "@" + TStatus.descRetorno + ": " + infoRecEvento.idEv;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Only the first occurrence is reported, as "code-description"; any further
                // occurrences in the list are not included.
                if (status.ocorrencias != null)
                {
                    var ocorrencia = status.ocorrencias;
                    throw new RegraDeNegocioException(string.Format("{0}-{1}", ocorrencia[0].codigo, ocorrencia[0].descricao));
                }

                // A code 1 reply reaches this line only when it has no occurrences, so this text
                // becomes Motivo while polling continues.
                motivo = string.Format("Erro: {0}-{1}", status.cdResposta, status.descResposta);
                if (status.cdResposta != 1)
                {
                    throw new RegraDeNegocioException(motivo);
                }

            }

            // Success text comes first and accumulated error texts follow. For example, "@<desc>:
            // ID1" followed by "@Erro:ID2\n A-x".
            reinf.Motivo = motivo + motivoEventos;
            // The polling loop reads only this returned code, never Motivo.
            return status.cdResposta;
        }
        #endregion

        #region EVENTO_2098_ABERTURA VERSAO V1_05_01
        /// <summary>
        /// Sends the event to the synchronous layout-1 service and interprets the reply in a single
        /// step, with no protocol polling.
        /// </summary>
        private void EnviarEvento_V1(Reinf reinf, X509Certificate2 certificado)
        {
            Patch_Arquivos patch_Arquivos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // The whole URL is chosen from the Reinf object itself rather than from a base URL
            // plus API path.
            string urlRecepcaoLoteSinc = WebServiceURL.DefineURL(reinf);

            // As in layout 2, generation sets reinf.IdLote, which the batch item id and file names
            // below rely on.
            var evtReabreEvPer = GerarReinf_V1(reinf);

            XmlDocument evtReabreEvPerSigned = Jalritor.EFDReinf.UtilReinf.AssinarXML.AssinarXml(evtReabreEvPer, "evtReabreEvPer", certificado);

            Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.Reinf reinfEnvioLoteEventos = new Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.Reinf();
            Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos envioEventos = new Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos();
            IList<Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf> evento2098 = new List<Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf>();

            Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf eventoReinf = new Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf();
            eventoReinf.Any = evtReabreEvPerSigned.DocumentElement;
            // The layout-1 batch item uses a lowercase id property, again holding the event id.
            eventoReinf.id = reinf.IdLote.ToString();
            evento2098.Add(eventoReinf);


            envioEventos.evento = evento2098.ToArray();
            reinfEnvioLoteEventos.loteEventos = envioEventos;



            XmlDocument xmlDocLote = Evvavex.Serialization.Xml.XmlHelper.Serialize(reinfEnvioLoteEventos, null);

            XmlDocument xmlDocEnvioLotes = xmlDocLote;
            // Same in-place namespace stripping as the layout-2 path: the document is reloaded
            // from its own stripped text before being saved and sent.
            xmlDocEnvioLotes.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocEnvioLotes));
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlDocEnvioLotes, patch_Arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2098_env), reinf);

            ValidarXml.ValidarXMLEnvioLoteContribuinte(xmlDocEnvioLotes);

            //Transmite
            Transmissao transmissao = new Transmissao();

            // This overload takes only the full URL; the reply is processed immediately below.
            XmlDocument docRetorno = transmissao.Transmitir(xmlDocEnvioLotes, certificado, urlRecepcaoLoteSinc);
            ProcessarRetorno_V1(reinf, xmlDocEnvioLotes, docRetorno);

            // Same "SUCESSO" test as layout 2, but here Motivo holds the raw descRetorno of the
            // last successful event, with no "@" prefix or id appended.
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(docRetorno, patch_Arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2098_env_ret));
            }
            else
            {
                xmlHelper.SalvarXML(docRetorno, patch_Arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2098_env_ret));
            }
        }

        /// <summary>
        /// Mirrors GerarReinf with the layout-1 classes, including copying the event id into
        /// reinf.IdLote.
        /// </summary>
        private XmlDocument GerarReinf_V1(Reinf reinf)
        {
            Jalritor.EFDReinf.Schemas.v1_05_01.evtReabreEvPer.Reinf evtReabreEvPer = new Jalritor.EFDReinf.Schemas.v1_05_01.evtReabreEvPer.Reinf();
            Jalritor.EFDReinf.Schemas.v1_05_01.evtReabreEvPer.ReinfEvtReabreEvPer evtReabreEvPerConteudo = new Jalritor.EFDReinf.Schemas.v1_05_01.evtReabreEvPer.ReinfEvtReabreEvPer();

            evtReabreEvPerConteudo.id = reinf.evtAbertura.ID;
            reinf.IdLote = evtReabreEvPerConteudo.id;
            evtReabreEvPerConteudo.ideEvento = CriarTag_ReinfEvtReabreEvPerIdeEvento_V1(reinf);
            evtReabreEvPerConteudo.ideContri = CriarTag_ReinfEvtReabreEvPerIdeContri_V1(reinf);
            evtReabreEvPer.evtReabreEvPer = evtReabreEvPerConteudo;

            XmlDocument xmlDocUnSigned = Evvavex.Serialization.Xml.XmlHelper.Serialize(evtReabreEvPer, null);
            XmlHelper xmlHelper = new XmlHelper();
            xmlDocUnSigned.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocUnSigned));
            return xmlDocUnSigned;
        }

        private ReinfEvtReabreEvPerIdeEvento CriarTag_ReinfEvtReabreEvPerIdeEvento_V1(Reinf reinf)
        {
            ReinfEvtReabreEvPerIdeEvento ideEvento = new ReinfEvtReabreEvPerIdeEvento();
            ideEvento.perApur = reinf.Evento_periodoApuracao;
            // Layout 1 types these fields as UInt32, so Convert.ToUInt32 is used instead of the
            // byte conversion.
            ideEvento.tpAmb = Convert.ToUInt32(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = Convert.ToUInt32(reinf.Evento_processoEmissao);
            ideEvento.verProc = "V1.00";
            return ideEvento;
        }

        private ReinfEvtReabreEvPerIdeContri CriarTag_ReinfEvtReabreEvPerIdeContri_V1(Reinf reinf)
        {
            ReinfEvtReabreEvPerIdeContri ideContri = new ReinfEvtReabreEvPerIdeContri();
            ideContri.tpInsc = Evvavex.Util.ConversorHelper.Byte((decimal)reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            return ideContri;
        }

        /// <summary>
        /// Unlike the layout-2 parser, failures here raise exception types that EnviarEvento does
        /// not catch: a plain Exception for an empty reply and an ApplicationException for a
        /// rejected batch. Both reach the caller.
        /// </summary>
        private void ProcessarRetorno_V1(Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)

        {
            string motivo = "";
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new Exception(motivo);
            }

            XmlHelper xmlHelper = new XmlHelper();
            var returno = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.Reinf>(xmlRetorno);

            Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos retornoEnvio = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos();
            retornoEnvio = returno.retornoLoteEventos;

            Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TStatus status = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TStatus();
            status = retornoEnvio.status;

            // Only the status text "0" leads to event processing; any other status throws with the
            // service's descRetorno.
            if (status.cdStatus == "0")
            {
                var retornoEventos = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos();
                retornoEventos = retornoEnvio.retornoEventos;
                List<Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf> evento = new List<Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf>();
                if (retornoEventos.@evento.Count() > 0)
                {
                    evento = retornoEventos.evento.ToList();

                    if (evento.Count > 0)
                    {
                        foreach (var eventoUnico in evento)
                        {
                            XmlElement xmlEvento = eventoUnico.Any;

                            XmlDocument xmlTotalizador = new XmlDocument();
                            xmlTotalizador.LoadXml(xmlEvento.OuterXml);

                            if (xmlTotalizador.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                var totalizador = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.Reinf>(xmlTotalizador);

                                Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal retornoTotalizador = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal();
                                retornoTotalizador = totalizador.evtTotal;

                                Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno ideRecRetorno = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = retornoTotalizador.ideRecRetorno;

                                Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TStatus TStatus = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TStatus();
                                TStatus = ideRecRetorno.ideStatus;

                                // Code 1 appends "Erro:<event id>\n <occurrences>" to motivo
                                // without the "@" separator that the layout-2 parser uses.
                                if (TStatus.cdRetorno == 1)
                                {
                                    var regOcorrencia = new List<Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    regOcorrencia = TStatus.regOcorrs.ToList();
                                    string regOcorrenciaLista = "";
                                    foreach (var ocorrencia in regOcorrencia)
                                    {
                                        if (!string.IsNullOrEmpty(regOcorrenciaLista)) regOcorrenciaLista += "\n";
                                        regOcorrenciaLista += string.Format("{0}-{1}", ocorrencia.codResp, ocorrencia.dscResp);
                                    }
                                    if (regOcorrenciaLista.Length > 0) motivo += "Erro:" + eventoUnico.id.ToString() + "\n " + regOcorrenciaLista;

                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv infoRecEvento = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEvento = retornoTotalizador.infoRecEv;

                                    Retornos retornoXML = new Retornos();
                                    retornoXML.codRetorno = TStatus.cdRetorno;
                                    retornoXML.tpEv = infoRecEvento.tpEv;
                                    reinf.evtAbertura.ID = infoRecEvento.idEv;

                                    // Grava o XML de envio e retorno no evento
                                    retornoXML.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEvento.idEv, "id");
                                    retornoXML.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEvento.idEv, "id");

                                    reinf.evtAbertura.retEventos = retornoXML;

                                }
                                else if (TStatus.cdRetorno == 0)
                                {
                                    // A success replaces motivo with the bare descRetorno,
                                    // discarding any error text gathered from earlier events in
                                    // the same reply.
                                    motivo = TStatus.descRetorno;
                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv infoRecEvento = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEvento = retornoTotalizador.infoRecEv;

                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTotal = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = retornoTotalizador.infoTotal;


                                    Retornos retornoXML = new Retornos();
                                    retornoXML.codRetorno = TStatus.cdRetorno;
                                    retornoXML.dhProcess = infoRecEvento.dhProcess;
                                    retornoXML.hash = infoRecEvento.hash;
                                    retornoXML.tpEv = infoRecEvento.tpEv;
                                    // The base receipt number comes from infoTotal in this layout.
                                    retornoXML.nrRecArqBase = infoTotal.nrRecArqBase;
                                    reinf.evtAbertura.ID = infoRecEvento.idEv;

                                    // Grava o XML de envio e retorno no evento
                                    retornoXML.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEvento.idEv, "id");
                                    retornoXML.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEvento.idEv, "id");

                                    reinf.evtAbertura.retEventos = retornoXML;

                                }
                                else if (TStatus.cdRetorno == 2)
                                {
                                    // Code 2 also replaces motivo outright and records the entry
                                    // protocol number instead of a base receipt number.
                                    motivo = TStatus.descRetorno;
                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv infoRecEvento = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    infoRecEvento = retornoTotalizador.infoRecEv;
                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTotal = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = retornoTotalizador.infoTotal;

                                    Retornos retornoXML = new Retornos();

                                    retornoXML.codRetorno = TStatus.cdRetorno;
                                    retornoXML.dhProcess = infoRecEvento.dhProcess;
                                    retornoXML.hash = infoRecEvento.hash;
                                    retornoXML.tpEv = infoRecEvento.tpEv;
                                    retornoXML.nrProtEnt = infoRecEvento.nrProtEntr;

                                    // Grava o XML de envio e retorno no evento
                                    retornoXML.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEvento.idEv, "id");
                                    retornoXML.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEvento.idEv, "id");

                                    reinf.evtAbertura.ID = infoRecEvento.idEv;

                                    reinf.evtAbertura.retEventos = retornoXML;

                                }
                            }
                        }
                    }
                }
            }
            else
            {
                throw new ApplicationException(status.descRetorno);
            }


            // When no event carried an evtTotal, motivo is still empty here, and the sender then
            // files the reply in the error folder.
            reinf.Motivo = motivo;

        }
        #endregion
    }
}
