/*
 * Builds, signs, sends and reads back an EFD-Reinf period-closing event (evtFechaEvPer) for one
 * contributor. EnviarEvento checks the certificate's expiry date, then picks a flow from
 * VersaoLeiaute: "2" uses the asynchronous v2_01_02 schemas (send the lot, then poll by protocol),
 * and any other value uses the v1_05_01 schemas with a single call. Both flows do the same steps:
 * map the Reinf entity into schema objects with the CriarTag helpers, serialize, strip namespaces,
 * sign, wrap in a lot envelope, save, validate, transmit, and then parse the reply. The Reinf
 * instance carries all state between these steps. IdLote, ProtocoloEnvioLote, Motivo, XmlEnvio,
 * XmlRetEnvio, evtFechamento.ID and evtFechamento.retEventos are written along the way, and the
 * Motivo text decides which folder the returned XML goes to.
 */
using Evvavex.Util;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono;
using Jalritor.EFDReinf.Schemas.v2_01_02.evtFechamento;
using Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono;
using Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorContribuinte;
using Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento;
using Jalritor.EFDReinf.UtilReinf;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;
using Reinf = Jalritor.EFDReinf.Entidade.Reinf;
using SerializeHelper = Evvavex.Serialization.Xml.XmlHelper;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Holds no per-call state besides one XmlHelper, so every input and result travels in the
    /// Reinf object passed to EnviarEvento.
    /// </summary>
    public class Fechamento
    {
        /// <summary>
        /// Shared helper used by both send flows. GerarReinf, GerarReinf_V1 and both return parsers
        /// create their own local XmlHelper, which hides this field inside those methods.
        /// </summary>
        private XmlHelper xmlHelper = new XmlHelper();
        public Fechamento()
        {
        }

        /// <summary>
        /// Returns the same Reinf instance it received, after the chosen flow has filled it in.
        /// Only RegraDeNegocioException is turned into a Motivo text. The expiry exception,
        /// ApplicationException from the v1 reply, Enum.Parse failures and other exceptions reach
        /// the caller.
        /// </summary>
        public Reinf EnviarEvento(Reinf reinf, X509Certificate2 certificado)
        {
            // The expiry string is parsed by ConversorHelper.Date and compared with local
            // DateTime.Now. An expired certificate therefore stops everything before any XML is
            // built or any request is made.
            if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
            {
                System.Exception e = new System.Exception(String.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
                throw e;
            }

            try
            {
                // This is an exact string comparison, so only "2" selects the asynchronous flow;
                // values like "2.0" or "1" go to the v1 flow. VersaoLeiaute must not be null,
                // because Equals is called on it.
                if (reinf.VersaoLeiaute.Equals("2"))
                    EnviarEvento_V2(reinf, certificado);
                else
                    EnviarEvento_V1(reinf, certificado);
            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                // A business error raised anywhere inside the flow ends up here. Motivo then reads
                // "Erro:" plus the message, and the return-file saving at the end of the flow is
                // skipped because control left it early.
                reinf.Motivo = "Erro:" + e.Message;
            }

            return reinf;
        }
        /// <summary>
        /// Asynchronous flow, in this order: generate the event, sign it, build a one-event lot,
        /// save and validate it, send it, read the reception reply, poll by protocol if one was
        /// issued, and finally save the reception reply.
        /// </summary>
        private void EnviarEvento_V2(Reinf reinf, X509Certificate2 certificado)
        {
            // Patch_Arquivos derives the target folders (Reinf_Envio, Reinf_EnvioRetorno,
            // Reinf_EnvioRetornoErros) from the start date and the save path.
            Patch_Arquivos patch_arquivos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // The base URL depends on the environment type converted to a byte, while the
            // reception path is fixed. Transmitir receives the two separately.
            string baseURL = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            string urlRecepcao = WebServiceURL.RetornaApiURLRecepcaoAssincrono();
            // GerarReinf also sets reinf.IdLote to the event id as a side effect. This must run
            // before the envelope below reads IdLote for its Id.
            XmlDocument xmlDocumentEvento = GerarReinf(reinf);

            // Only the element named evtFechaEvPer is signed. The signed document's root element
            // is then embedded in the lot.
            XmlDocument xmlDocAssinado = AssinarXML.AssinarXml(xmlDocumentEvento, "evtFechaEvPer", certificado);

            // The lot holds exactly one event, and its contributor block repeats the same
            // inscription data used inside the event itself.
            Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf envioLoteEventosAssincrono = new Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf()
            {
                envioLoteEventos = new ReinfEnvioLoteEventos
                {
                    ideContribuinte = new Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte
                    {
                        nrInsc = reinf.Contribuinte_nrInscricao,
                        tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao),
                    },
                    eventos = new ReinfEnvioLoteEventosEventos
                    {
                        evento = new List<Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf>
                        {
                            new Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf
                            {
                                // The signed root element goes in as-is through Any. Its Id is
                                // IdLote, which GerarReinf just made equal to the event id.
                                Any = xmlDocAssinado.DocumentElement,
                                Id = reinf.IdLote.ToString()
                            }
                        }.ToArray()
                    },
                }
            };

            // The envelope is serialized and then reloaded from namespace-stripped text, the same
            // two-step pattern GerarReinf uses for the event.
            XmlDocument xmlDoc = SerializeHelper.Serialize<Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf>(envioLoteEventosAssincrono);
            xmlDoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDoc));
            // The envelope is saved, and XmlEnvio records SalvarXML's result, before
            // ValidarXMLEnvioLoteFechamento and before transmission.
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlDoc, patch_arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env), reinf);
            ValidarXml.ValidarXMLEnvioLoteFechamento(xmlDoc);

            UtilReinf.Transmissao transmissao = new UtilReinf.Transmissao();
            // The reply is the reception answer only. Event results arrive later through
            // ConsultarProcessamentoProtocolo.
            XmlDocument xmlDocumentRetornoRecepcao = transmissao.Transmitir(xmlDoc, certificado, baseURL, urlRecepcao);

            // RetornoEnvioLote fills reinf by reference, including ProtocoloEnvioLote, which the
            // next check reads.
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, xmlDocumentRetornoRecepcao);
            // Polling happens only when reception returned a protocol. Without one, Motivo stays
            // whatever RetornoEnvioLote set.
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                //Consulta o lote por protocolo
                ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlDoc);
            }

            // Motivo must be non-null here. A substring match on "SUCESSO" or "EM PROCESSAMENTO"
            // routes the reception reply to the normal folder and records XmlRetEnvio. Any other
            // text, including an empty Motivo, sends it to the error folder and leaves XmlRetEnvio
            // unchanged.
            if (reinf.Motivo.Contains("SUCESSO") || reinf.Motivo.Contains("EM PROCESSAMENTO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(xmlDocumentRetornoRecepcao, patch_arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env_ret));
            }
            else
            {
                xmlHelper.SalvarXML(xmlDocumentRetornoRecepcao, patch_arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env_ret));
            }
        }
        /// <summary>
        /// Maps the entity into the v2_01_02 evtFechaEvPer object, taking the event id from
        /// reinf.evtFechamento.ID. It then serializes the object and returns a namespace-free
        /// XmlDocument ready for signing.
        /// </summary>
        private XmlDocument GerarReinf(Reinf reinf)
        {
            Schemas.v2_01_02.evtFechamento.Reinf reinfEvtFechamento = new Schemas.v2_01_02.evtFechamento.Reinf()
            {
                evtFechaEvPer = new ReinfEvtFechaEvPer()
                {
                    id = reinf.evtFechamento.ID,
                    ideEvento = CriarTag_ReinfEvtFechaEvPerIdeEvento(reinf),
                    ideContri = CriarTag_ReinfEvtFechaEvPerIdeContri(reinf),
                    ideRespInf = CriarTag_ReinfEvtFechaEvPerIdeRespInf(reinf),
                    infoFech = CriarTag_ReinfEvtFechaEvPerInfoFech(reinf),
                }
            };

            // IdLote becomes the event id, and it is later used both as the lot event Id and as
            // the key for file names.
            reinf.IdLote = reinfEvtFechamento.evtFechaEvPer.id;

            XmlDocument xmlDocumentResult = SerializeHelper.Serialize<Schemas.v2_01_02.evtFechamento.Reinf>(reinfEvtFechamento);
            XmlHelper xmlHelper = new XmlHelper();
            xmlDocumentResult.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocumentResult));
            return xmlDocumentResult;
        }
        /// <summary>
        /// ideEvento carries the period, the environment and emission process as bytes, and the
        /// process version as text. Unlike the v1 builder, the version comes from the entity here.
        /// </summary>
        private ReinfEvtFechaEvPerIdeEvento CriarTag_ReinfEvtFechaEvPerIdeEvento(Reinf reinf)
        {
            ReinfEvtFechaEvPerIdeEvento _ReinfEvtFechamentoIdeEvento = new ReinfEvtFechaEvPerIdeEvento()
            {
                perApur = reinf.Evento_periodoApuracao,
                tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente),
                procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao),
                verProc = reinf.Evento_versaoProcesso.ToString(),
            };
            return _ReinfEvtFechamentoIdeEvento;
        }
        /// <summary>
        /// The contributor type is converted to a byte and the inscription number is copied
        /// unchanged. The same pair appears in the lot envelope.
        /// </summary>
        private ReinfEvtFechaEvPerIdeContri CriarTag_ReinfEvtFechaEvPerIdeContri(Reinf reinf)
        {
            ReinfEvtFechaEvPerIdeContri _ReinfEvtFechamentoIdeContri = new ReinfEvtFechaEvPerIdeContri()
            {
                tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao),
                nrInsc = reinf.Contribuinte_nrInscricao,
            };
            return _ReinfEvtFechamentoIdeContri;
        }
        /// <summary>
        /// Builds the responsible person's block. Responsavel_telefone must be non-null because
        /// Replace is called on it. Spaces are removed, so "11 3333 4444" is sent as "1133334444".
        /// </summary>
        private ReinfEvtFechaEvPerIdeRespInf CriarTag_ReinfEvtFechaEvPerIdeRespInf(Reinf reinf)
        {
            ReinfEvtFechaEvPerIdeRespInf _ReinfEvtFechamentoIdeRespInf = new ReinfEvtFechaEvPerIdeRespInf()
            {
                nmResp = reinf.evtFechamento.Responsavel_nmResp,
                cpfResp = reinf.evtFechamento.Responsavel_cpfResp,
                telefone = reinf.evtFechamento.Responsavel_telefone.Replace(" ", ""),
                email = reinf.evtFechamento.Responsavel_email,
            };
            return _ReinfEvtFechamentoIdeRespInf;
        }
        /// <summary>
        /// In v2 the seven closing indicators are copied straight from the entity's strings. The v1
        /// builder instead parses them into enums and adds two optional fields.
        /// </summary>
        private ReinfEvtFechaEvPerInfoFech CriarTag_ReinfEvtFechaEvPerInfoFech(Reinf reinf)
        {
            ReinfEvtFechaEvPerInfoFech _ReinfEvtFechamentoInfoFech = new ReinfEvtFechaEvPerInfoFech()
            {
                evtServTm = reinf.evtFechamento.Fechamento_evtServTm,
                evtServPr = reinf.evtFechamento.Fechamento_evtServPr,
                evtAssDespRec = reinf.evtFechamento.Fechamento_evtAssDespRec,
                evtAssDespRep = reinf.evtFechamento.Fechamento_evtAssDespRep,
                evtComProd = reinf.evtFechamento.Fechamento_evtComProd,
                evtCPRB= reinf.evtFechamento.Fechamento_evtCPRB,
                evtAquis = reinf.evtFechamento.Fechamento_evtAquis,
            };
            return _ReinfEvtFechamentoInfoFech;
        }

        /// <summary>
        /// Polls the asynchronous consultation for reinf.ProtocoloEnvioLote at most three times and
        /// waits 3 seconds before each call. It stops as soon as a reply code is not 1. For
        /// example, replies 1, 1, 2 take three calls and about 9 seconds of sleep; a first reply of
        /// 2 stops after one call.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            string baseURL = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            string urlConsulta = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            for (int i = 1; i <= 3; i++)
            {
                // Blocks the calling thread; the total wait is at most 9 seconds plus request
                // time.
                Thread.Sleep(3000); //Aguarde para que o lote seja processado (RECOMENDADO NO MINIMO 3 SEGUNDOS)

                // A new Transmissao is created for each attempt, and each call uses the same base
                // URL and protocol path built above.
                Transmissao consulta = new Transmissao();
                XmlDocument xmlDocumentRetornoConsulta = consulta.ConsultarProtocoloLote(certificado, baseURL, urlConsulta);
                // Motivo and the event results are overwritten on every attempt, so the last
                // processed reply is the one left in reinf. A RegraDeNegocioException thrown here
                // ends the loop and is caught by EnviarEvento.
                int cdResposta = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, xmlDocumentRetornoConsulta);
                if (cdResposta != 1)
                {
                    break;
                }

            }
        }

        /// <summary>
        /// Reads one consultation reply and returns its lot code, which tells the polling loop
        /// whether to go on. Codes 2 and 3 lead to per-event parsing. Other codes either throw or,
        /// for 1, only set Motivo. At the end Motivo is the last status text plus any accumulated
        /// event errors.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            // An empty reply throws a business exception, which EnviarEvento turns into
            // "Erro:Erro: Arquivo xml de retorno está em branco!".
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            // ret keeps the latest success or status text and is replaced each time. erro collects
            // occurrence text from every event with code 1. Both are joined into Motivo at the
            // end.
            string ret = "";
            string erro = "";
            XmlHelper xmlHelper = new XmlHelper();

            Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf Reinf = SerializeHelper.Deserialize<Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);
            ReinfRetornoLoteEventosAssincrono retornoLoteEventosAssincrono = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
            retornoLoteEventosAssincrono = Reinf.retornoLoteEventosAssincrono;

            Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus LoteStatus = new Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();
            LoteStatus = retornoLoteEventosAssincrono.status;

            string v = string.Empty;
            string vErro = string.Empty;

            // The code is converted through ConversorHelper.Int and compared as text, so only
            // values that convert to exactly 2 or 3 enter this branch.
            if (ConversorHelper.Int(LoteStatus.cdResposta).ToString().Equals("2") || ConversorHelper.Int(LoteStatus.cdResposta).ToString().Equals("3"))
            {
                // Without retornoEventos, nothing is parsed and Motivo ends up empty. The caller
                // then files the reception reply under errors.
                if (Reinf.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    var retornoEventos = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    retornoEventos = retornoLoteEventosAssincrono.retornoEventos;

                    // retornoEventos.evento must be non-null here, since Count() is called on it.
                    if (retornoEventos.evento.Count() > 0)
                    {
                        Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento[] evento = retornoEventos.evento;

                        // Each returned event overwrites reinf.evtFechamento.ID and retEventos, so
                        // when several events come back, the last one with code 0, 1 or 2 wins.
                        foreach (var item in evento)
                        {
                            var itemElement = item.retornoEvento;
                            XmlDocument itemDoc = new XmlDocument();
                            // The event's XML is reparsed into its own document so it can be
                            // searched by tag name and deserialized into the matching totalizer
                            // schema.
                            itemDoc.LoadXml(itemElement.OuterXml);

                            // The evtTotalContrib and evtTotal checks are independent ifs, not
                            // else-if. An item containing both tags would be processed twice, and
                            // the second pass would overwrite the first.
                            if (itemDoc.GetElementsByTagName("evtTotalContrib").Count > 0)
                            {
                                Schemas.v2_01_02.retornoTotalizadorContribuinte.Reinf ReinfTc = SerializeHelper.Deserialize<Schemas.v2_01_02.retornoTotalizadorContribuinte.Reinf>(itemDoc);
                                var reinfEvtTotalContrib = new Schemas.v2_01_02.retornoTotalizadorContribuinte.ReinfEvtTotalContrib();
                                reinfEvtTotalContrib = ReinfTc.evtTotalContrib;

                                var evtTotalContribinfoRecEv = new Schemas.v2_01_02.retornoTotalizadorContribuinte.ReinfEvtTotalContribInfoRecEv();
                                evtTotalContribinfoRecEv = reinfEvtTotalContrib.infoRecEv;

                                var evtTotalContribIdeRecRetorno = new Schemas.v2_01_02.retornoTotalizadorContribuinte.ReinfEvtTotalContribIdeRecRetorno();
                                evtTotalContribIdeRecRetorno = reinfEvtTotalContrib.ideRecRetorno;

                                var evtTotalContribIdeStatus = new Schemas.v2_01_02.retornoTotalizadorContribuinte.ReinfEvtTotalContribIdeRecRetornoIdeStatus();
                                evtTotalContribIdeStatus = evtTotalContribIdeRecRetorno.ideStatus;

                                // Code 1 is the occurrence path. It adds occurrence text to erro,
                                // does not touch ret, and does not record dhProcess, hash or
                                // nrRecArqBase.
                                if (evtTotalContribIdeStatus.cdRetorno == 1)
                                {
                                    var regOcorrs = new List<Schemas.v2_01_02.retornoTotalizadorContribuinte.ReinfEvtTotalContribIdeRecRetornoIdeStatusRegOcorrs>();
                                    // regOcorrs must be non-null for ToList.
                                    regOcorrs = evtTotalContribIdeStatus.regOcorrs.ToList();

                                    string ocorrencia = "";

                                    // Occurrences are joined with newlines. Pairs (A, "x") and (B,
                                    // "y") give "A-x\nB-y", and erro then gains "@Erro:" + item Id
                                    // + "\n A-x\nB-y".
                                    foreach (var ocorren in regOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(ocorrencia))
                                            ocorrencia += "\n";
                                        ocorrencia += $"{ocorren.codResp}-{ocorren.dscResp}";
                                    }
 
                                    if (ocorrencia.Length > 0)
                                        erro += "@Erro:" + item.Id.ToString() + "\n " + ocorrencia;

                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalContribIdeStatus.cdRetorno;
                                    pRetornos.tpEv = evtTotalContribinfoRecEv.tpEv;
                                    // The protocol is copied only when present, leaving the
                                    // Retornos default otherwise.
                                    if (!(evtTotalContribinfoRecEv.nrProtEntr is null))
                                    {
                                        pRetornos.nrProtEnt = evtTotalContribinfoRecEv.nrProtEntr;
                                    }
                                    // PegarXML picks fragments out of the sent lot and the raw
                                    // reply by the returned idEv, using the capital "Id"
                                    // attribute. The v1 parser uses lowercase "id".
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtTotalContribinfoRecEv.idEv, "Id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtTotalContribinfoRecEv.idEv, "Id");

                                    // The entity's event id is replaced with the id the service
                                    // returned.
                                    reinf.evtFechamento.ID = evtTotalContribinfoRecEv.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;
                                }
                                else if (evtTotalContribIdeStatus.cdRetorno == 0)
                                {
                                    // Code 0 records the processing date, hash, event type and
                                    // receipt number, plus the protocol when present.
                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalContribIdeStatus.cdRetorno;
                                    pRetornos.dhProcess = evtTotalContribinfoRecEv.dhProcess;
                                    pRetornos.hash = evtTotalContribinfoRecEv.hash;
                                    pRetornos.tpEv = evtTotalContribinfoRecEv.tpEv;
                                    pRetornos.nrRecArqBase = evtTotalContribinfoRecEv.nrRecArqBase;
                                    if (!(evtTotalContribinfoRecEv.nrProtEntr is null))
                                    {
                                        pRetornos.nrProtEnt = evtTotalContribinfoRecEv.nrProtEntr;
                                    }
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtTotalContribinfoRecEv.idEv, "Id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtTotalContribinfoRecEv.idEv, "Id");

                                    reinf.evtFechamento.ID = evtTotalContribinfoRecEv.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;

                                    // ret becomes "@" + description + ": " + idEv. It replaces any
                                    // earlier ret but leaves erro intact.
                                    ret = $"@{evtTotalContribIdeStatus.descRetorno}: {evtTotalContribinfoRecEv.idEv}";
                                }
                                else if (evtTotalContribIdeStatus.cdRetorno == 2)
                                {
                                    // Code 2 records the same fields as code 0 except the receipt
                                    // number. Here the protocol is assigned without a null check.
                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalContribIdeStatus.cdRetorno;
                                    pRetornos.dhProcess = evtTotalContribinfoRecEv.dhProcess;
                                    pRetornos.hash = evtTotalContribinfoRecEv.hash;
                                    pRetornos.tpEv = evtTotalContribinfoRecEv.tpEv;
                                    pRetornos.nrProtEnt = evtTotalContribinfoRecEv.nrProtEntr;
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtTotalContribinfoRecEv.idEv, "Id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtTotalContribinfoRecEv.idEv, "Id");

                                    reinf.evtFechamento.ID = evtTotalContribinfoRecEv.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;

                                    ret = $"@{evtTotalContribIdeStatus.descRetorno}: {evtTotalContribinfoRecEv.idEv}";
                                }
                            }
                            // Handling for the evtTotal totalizer mirrors the evtTotalContrib
                            // branch, but uses the retornoTotalizadorEvento schema types.
                            if (itemDoc.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                Schemas.v2_01_02.retornoTotalizadorEvento.Reinf _ReinfE = SerializeHelper.Deserialize<Schemas.v2_01_02.retornoTotalizadorEvento.Reinf>(itemDoc);
                                var reinfEvtTotal = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal();
                                reinfEvtTotal = _ReinfE.evtTotal;

                                var evtTotalInfoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                evtTotalInfoRecEv = reinfEvtTotal.infoRecEv;

                                var evtTotalIdeRecRetorno = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                evtTotalIdeRecRetorno = reinfEvtTotal.ideRecRetorno;

                                var evtTotalIdeStatus = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus();
                                evtTotalIdeStatus = evtTotalIdeRecRetorno.ideStatus;

                                if (evtTotalIdeStatus.cdRetorno == 1)
                                {
                                    var regOcorrs = new List<Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                    regOcorrs = evtTotalIdeStatus.regOcorrs.ToList();

                                    string ocorrencia = "";

                                    foreach (var ocorren in regOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(ocorrencia))
                                            ocorrencia += "\n";
                                        ocorrencia += $"{ocorren.codResp}-{ocorren.dscResp}";
                                    }

                                    if (ocorrencia.Length > 0)
                                        erro += "@Erro:" + item.Id.ToString() + "\n " + ocorrencia;

                                    // Unlike the evtTotalContrib branch, the code-1 result here
                                    // stores no protocol number.
                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalIdeStatus.cdRetorno;
                                    pRetornos.tpEv = evtTotalInfoRecEv.tpEv;
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtTotalInfoRecEv.idEv, "Id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtTotalInfoRecEv.idEv, "Id");

                                    reinf.evtFechamento.ID = evtTotalInfoRecEv.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;
                                }
                                else if (evtTotalIdeStatus.cdRetorno == 0)
                                {
                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalIdeStatus.cdRetorno;
                                    pRetornos.dhProcess = evtTotalInfoRecEv.dhProcess;
                                    pRetornos.hash = evtTotalInfoRecEv.hash;
                                    pRetornos.tpEv = evtTotalInfoRecEv.tpEv;
                                    // The receipt number is copied only when present.
                                    if (!(evtTotalInfoRecEv.nrRecArqBase is null))
                                    {
                                        pRetornos.nrRecArqBase = evtTotalInfoRecEv.nrRecArqBase;
                                    }
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtTotalInfoRecEv.idEv, "Id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtTotalInfoRecEv.idEv, "Id");

                                    reinf.evtFechamento.ID = evtTotalInfoRecEv.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;

                                    ret = $"@{evtTotalIdeStatus.descRetorno}: {evtTotalInfoRecEv.idEv}";
                                }
                                else if (evtTotalIdeStatus.cdRetorno == 2)
                                {
                                    ret = evtTotalIdeStatus.descRetorno;

                                    var infoTotal = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = reinfEvtTotal.infoTotal;

                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalIdeStatus.cdRetorno;
                                    pRetornos.dhProcess = evtTotalInfoRecEv.dhProcess;
                                    pRetornos.hash = evtTotalInfoRecEv.hash;
                                    pRetornos.tpEv = evtTotalInfoRecEv.tpEv;
                                    pRetornos.nrProtEnt = evtTotalInfoRecEv.nrProtEntr;
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtTotalInfoRecEv.idEv, "Id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtTotalInfoRecEv.idEv, "Id");

                                    reinf.evtFechamento.ID = evtTotalInfoRecEv.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;

                                    // This assignment replaces the plain description set at the
                                    // start of this branch, so the final text has the same "@desc:
                                    // idEv" form as the other success cases.
                                    ret = $"@{evtTotalIdeStatus.descRetorno}: {evtTotalInfoRecEv.idEv}";
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Reached for every code other than 2 and 3, including 1 (still processing).
                if (LoteStatus.ocorrencias != null)
                {
                    Schemas.v2_01_02.retornoLoteEventosAssincrono.TOcorrenciasOcorrencia[] ocorrencias = LoteStatus.ocorrencias;

                    // Only the first occurrence becomes the exception message, for example "C-d".
                    // EnviarEvento then reports it as "Erro:C-d", and the polling loop ends.
                    throw new Util.UI.Mensagens.Exception.RegraDeNegocioException($"{ocorrencias[0].codigo}-{ocorrencias[0].descricao}");
                }

                // With no occurrences, code 1 and description D give Motivo "Erro: 1-D" and the
                // method returns 1 so polling continues. A code such as 5 throws with "Erro: 5-D"
                // instead.
                ret = $"Erro: {LoteStatus.cdResposta}-{LoteStatus.descResposta}";
                if (LoteStatus.cdResposta != 1)
                {
                    throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(ret);
                }
            }

            // For a single successful event with no occurrences, Motivo is just "@desc: idEv".
            // With errors, the "@Erro:..." blocks are appended after it.
            reinf.Motivo = ret + erro;

            // The raw lot code is returned, and ConsultarProcessamentoProtocolo continues only
            // while it equals 1.
            return LoteStatus.cdResposta;
        }

        /// <summary>
        /// v1 flow with the same build, sign, wrap, save and validate steps as v2, but a single
        /// synchronous call whose reply already carries the event results, so there is no polling.
        /// </summary>
        private void EnviarEvento_V1(Reinf reinf, X509Certificate2 certificado)
        {
            Patch_Arquivos patch_arquivos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // DefineURL derives the full service URL from the entity, whereas v2 builds a base URL
            // and a path separately.
            string urlServico = WebServiceURL.DefineURL(reinf);
            // Like GerarReinf, this also sets reinf.IdLote, which the envelope's id and the file
            // names below rely on.
            XmlDocument xmlDocumentEvento = GerarReinf_V1(reinf);


            XmlDocument xmlDocAssinado = AssinarXML.AssinarXml(xmlDocumentEvento, "evtFechaEvPer", certificado);

            // The v1 lot envelope has no contributor block, only the list holding the one signed
            // event.
            Schemas.v1_05_01.envioLoteEventos.Reinf envioLoteEventos = new Schemas.v1_05_01.envioLoteEventos.Reinf()
            {
                loteEventos = new Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos
                {
                    evento = new List<Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf>
                    {
                        new Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf
                        {
                            Any = xmlDocAssinado.DocumentElement,
                            id = reinf.IdLote.ToString()
                        }
                    }.ToArray()
                }
            };

            XmlDocument xmlDoc = SerializeHelper.Serialize<Schemas.v1_05_01.envioLoteEventos.Reinf>(envioLoteEventos);
            xmlDoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDoc));
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlDoc, patch_arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env), reinf);
            ValidarXml.ValidarXMLEnvioLoteFechamento(xmlDoc);

            UtilReinf.Transmissao transmissao = new UtilReinf.Transmissao();
            // The three-argument Transmitir takes the single service URL.
            XmlDocument xmlDocumentRetorno = transmissao.Transmitir(xmlDoc, certificado, urlServico);

            // reinf is passed without ref, but it is a reference, so the Motivo and event results
            // set inside are visible to the check that follows.
            ProcessarRetorno_V1(reinf, xmlDoc, xmlDocumentRetorno);

            // Same routing rule as v2. Motivo must be non-null, and only "SUCESSO" or "EM
            // PROCESSAMENTO" in it leads to the normal folder and sets XmlRetEnvio.
            if (reinf.Motivo.Contains("SUCESSO") || reinf.Motivo.Contains("EM PROCESSAMENTO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(xmlDocumentRetorno, patch_arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env_ret));
            }
            else
            {
                xmlHelper.SalvarXML(xmlDocumentRetorno, patch_arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2099_env_ret));
            }
        }

        /// <summary>
        /// Same mapping as GerarReinf, targeting the v1_05_01 evtFechamento schema. It also copies
        /// the event id into IdLote.
        /// </summary>
        private XmlDocument GerarReinf_V1(Reinf reinf)
        {
            Schemas.v1_05_01.evtFechamento.Reinf reinfEvtFechamento = new Schemas.v1_05_01.evtFechamento.Reinf()
            {
                evtFechaEvPer = new Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPer()
                {
                    id = reinf.evtFechamento.ID,
                    ideEvento = CriarTag_ReinfEvtFechaEvPerIdeEvento_V1(reinf),
                    ideContri = CriarTag_ReinfEvtFechaEvPerIdeContri_V1(reinf),
                    ideRespInf = CriarTag_ReinfEvtFechaEvPerIdeRespInf_V1(reinf),
                    infoFech = CriarTag_ReinfEvtFechaEvPerInfoFech_V1(reinf),
                }
            };

            reinf.IdLote = reinfEvtFechamento.evtFechaEvPer.id;

            XmlDocument xmlDocumentResult = SerializeHelper.Serialize<Schemas.v1_05_01.evtFechamento.Reinf>(reinfEvtFechamento);
            XmlHelper xmlHelper = new XmlHelper();
            xmlDocumentResult.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocumentResult));
            return xmlDocumentResult;
        }
        /// <summary>
        /// tpAmb and procEmi go through Convert.ToUInt32 here instead of ConversorHelper.Byte, and
        /// verProc is the fixed text "V1.00" regardless of the entity's version.
        /// </summary>
        private Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerIdeEvento CriarTag_ReinfEvtFechaEvPerIdeEvento_V1(Reinf reinf)
        {
            var _ReinfEvtFechamentoIdeEvento = new Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerIdeEvento()
            {
                perApur = reinf.Evento_periodoApuracao,
                tpAmb = Convert.ToUInt32(reinf.Evento_tipoAmbiente),
                procEmi = Convert.ToUInt32(reinf.Evento_processoEmissao),
                verProc = "V1.00"
            };
            return _ReinfEvtFechamentoIdeEvento;
        }
        /// <summary>
        /// This contributor block matches the v2 one, but uses v1 schema types.
        /// </summary>
        private Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerIdeContri CriarTag_ReinfEvtFechaEvPerIdeContri_V1(Reinf reinf)
        {
            var _ReinfEvtFechamentoIdeContri = new Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerIdeContri()
            {
                tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao),
                nrInsc = reinf.Contribuinte_nrInscricao,
            };
            return _ReinfEvtFechamentoIdeContri;
        }
        /// <summary>
        /// The same space removal as v2 applies, so Responsavel_telefone must be non-null.
        /// </summary>
        private Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerIdeRespInf CriarTag_ReinfEvtFechaEvPerIdeRespInf_V1(Reinf reinf)
        {
            var _ReinfEvtFechamentoIdeRespInf = new Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerIdeRespInf()
            {
                nmResp = reinf.evtFechamento.Responsavel_nmResp,
                cpfResp = reinf.evtFechamento.Responsavel_cpfResp,
                telefone = reinf.evtFechamento.Responsavel_telefone.Replace(" ", ""),
                email = reinf.evtFechamento.Responsavel_email,
            };
            return _ReinfEvtFechamentoIdeRespInf;
        }
        /// <summary>
        /// Each closing indicator string must parse as a member of its v1 enum. Enum.Parse is
        /// case-sensitive and throws on null, empty or unknown text, and those exceptions are not
        /// caught by EnviarEvento.
        /// </summary>
        private Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFech CriarTag_ReinfEvtFechaEvPerInfoFech_V1(Reinf reinf)
        {
            var _ReinfEvtFechamentoInfoFech = new Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFech()
            {
                evtServTm = (Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtServTm)Enum.Parse(typeof(Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtServTm), reinf.evtFechamento.Fechamento_evtServTm),
                evtServPr = (Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtServPr)Enum.Parse(typeof(Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtServPr), reinf.evtFechamento.Fechamento_evtServPr),
                evtAssDespRec = (Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtAssDespRec)Enum.Parse(typeof(Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtAssDespRec), reinf.evtFechamento.Fechamento_evtAssDespRec),
                evtAssDespRep = (Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtAssDespRep)Enum.Parse(typeof(Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtAssDespRep), reinf.evtFechamento.Fechamento_evtAssDespRep),
                evtComProd = (Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtComProd)Enum.Parse(typeof(Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtComProd), reinf.evtFechamento.Fechamento_evtComProd),
                evtCPRB = (Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtCPRB)Enum.Parse(typeof(Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtCPRB), reinf.evtFechamento.Fechamento_evtCPRB),
                evtAquis = (Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtAquis)Enum.Parse(typeof(Schemas.v1_05_01.evtFechamento.ReinfEvtFechaEvPerInfoFechEvtAquis), reinf.evtFechamento.Fechamento_evtAquis),
            };

            // evtPgtos and compSemMovto are set only when non-empty. Otherwise they keep the
            // schema object's defaults.
            if (!string.IsNullOrEmpty(reinf.evtFechamento.Fechamento_evtPgtos))
                _ReinfEvtFechamentoInfoFech.evtPgtos = reinf.evtFechamento.Fechamento_evtPgtos;

            if (!string.IsNullOrEmpty(reinf.evtFechamento.Fechamento_compSemMovto))
                _ReinfEvtFechamentoInfoFech.compSemMovto = reinf.evtFechamento.Fechamento_compSemMovto;

            return _ReinfEvtFechamentoInfoFech;
        }

        /// <summary>
        /// Parses the v1 reply. A lot status other than "0" throws, and only evtTotal items are
        /// read. Motivo ends as the accumulated or replaced text in ret.
        /// </summary>
        private void ProcessarRetorno_V1(Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string ret = "";

            // ret is still empty here, so an empty reply throws a plain Exception with an empty
            // message. EnviarEvento does not catch it.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                Exception ex = new Exception(ret);
                throw ex;
            }
            XmlHelper xmlHelper = new XmlHelper();
            Schemas.v1_05_01.retornoLoteEventos.Reinf Reinf = SerializeHelper.Deserialize<Schemas.v1_05_01.retornoLoteEventos.Reinf>(xmlRetorno);
            var retornoLoteEventos = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos();
            retornoLoteEventos = Reinf.retornoLoteEventos;

            Schemas.v1_05_01.retornoLoteEventos.TStatus LoteStatus = new Schemas.v1_05_01.retornoLoteEventos.TStatus();
            LoteStatus = retornoLoteEventos.status;

            // Lot status is compared as the string "0". Any other value throws
            // ApplicationException carrying descRetorno.
            if (LoteStatus.cdStatus == "0")
            {
                Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos _retornoEventos = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos();
                _retornoEventos = retornoLoteEventos.retornoEventos;

                var evento = new List<Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf>();

                // retornoEventos and its evento array must be non-null at this point.
                if (_retornoEventos.evento.Count() > 0)
                {
                    evento = _retornoEventos.evento.ToList();

                    if (evento.Count > 0)
                    {
                        foreach (var item in evento)
                        {
                            var itemElement = item.Any;
                            XmlDocument itemDoc = new XmlDocument();
                            itemDoc.LoadXml(itemElement.OuterXml);

                            // Items without an evtTotal element are skipped and leave reinf
                            // untouched.
                            if (itemDoc.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                Schemas.v1_05_01.retornoTotalizadorEvento.Reinf _ReinfE = SerializeHelper.Deserialize<Schemas.v1_05_01.retornoTotalizadorEvento.Reinf>(itemDoc);
                                var reinfEvtTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal();
                                reinfEvtTotal = _ReinfE.evtTotal;

                                var evtTotalIdeRecRetorno = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                evtTotalIdeRecRetorno = reinfEvtTotal.ideRecRetorno;

                                var evtTotalIdeStatus = new Schemas.v1_05_01.retornoTotalizadorEvento.TStatus();
                                evtTotalIdeStatus = evtTotalIdeRecRetorno.ideStatus;

                                // With code 1, occurrences are appended to ret, using "Erro:"
                                // without the "@" that v2 adds.
                                if (evtTotalIdeStatus.cdRetorno == 1)
                                {
                                    var regOcorrs = new List<Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    regOcorrs = evtTotalIdeStatus.regOcorrs.ToList();

                                    string ocorrencia = "";

                                    foreach (var ocorren in regOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(ocorrencia))
                                            ocorrencia += "\n";
                                        ocorrencia += $"{ocorren.codResp}-{ocorren.dscResp}";
                                    }

                                    // Because the success branches assign ret instead of
                                    // appending, a later event with code 0 or 2 erases error text
                                    // gathered from earlier events.
                                    if (ocorrencia.Length > 0)
                                        ret += "Erro:" + item.id.ToString() + "\n " + ocorrencia;

                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtTotalInfoRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtTotalInfoRecEv = reinfEvtTotal.infoRecEv;

                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalIdeStatus.cdRetorno;
                                    pRetornos.tpEv = evtTotalInfoRecEv.tpEv;

                                    reinf.evtFechamento.ID = evtTotalInfoRecEv.idEv.ToString();
                                    // v1 fragments are located by the lowercase "id" attribute.
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtTotalInfoRecEv.idEv, "id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtTotalInfoRecEv.idEv, "id");

                                    reinf.evtFechamento.retEventos = pRetornos;
                                }
                                else if (evtTotalIdeStatus.cdRetorno == 0)
                                {
                                    // Success text is the bare description, without the "@" prefix
                                    // or id used in v2.
                                    ret = evtTotalIdeStatus.descRetorno;

                                    var evtInfoTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoTotal = reinfEvtTotal.infoRecEv;

                                    var infoTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = reinfEvtTotal.infoTotal;

                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalIdeStatus.cdRetorno;
                                    pRetornos.dhProcess = evtInfoTotal.dhProcess;
                                    pRetornos.hash = evtInfoTotal.hash;
                                    pRetornos.tpEv = evtInfoTotal.tpEv;
                                    // The receipt number comes from infoTotal rather than
                                    // infoRecEv, so infoTotal must be present when the code is 0.
                                    pRetornos.nrRecArqBase = infoTotal.nrRecArqBase;
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoTotal.idEv, "id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoTotal.idEv, "id");

                                    reinf.evtFechamento.ID = evtInfoTotal.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;
                                }
                                else if (evtTotalIdeStatus.cdRetorno == 2)
                                {
                                    ret = evtTotalIdeStatus.descRetorno;

                                    var evtInfoTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoTotal = reinfEvtTotal.infoRecEv;

                                    var infoTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = reinfEvtTotal.infoTotal;

                                    Entidade.Retornos pRetornos = new Entidade.Retornos();
                                    pRetornos.codRetorno = evtTotalIdeStatus.cdRetorno;
                                    pRetornos.dhProcess = evtInfoTotal.dhProcess;
                                    pRetornos.hash = evtInfoTotal.hash;
                                    pRetornos.tpEv = evtInfoTotal.tpEv;
                                    // Code 2 stores the protocol but no receipt number.
                                    pRetornos.nrProtEnt = evtInfoTotal.nrProtEntr;
                                    pRetornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoTotal.idEv, "id");
                                    pRetornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoTotal.idEv, "id");

                                    reinf.evtFechamento.ID = evtInfoTotal.idEv.ToString();
                                    reinf.evtFechamento.retEventos = pRetornos;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Propagates to the caller of EnviarEvento, because only RegraDeNegocioException
                // is caught there.
                throw new ApplicationException(LoteStatus.descRetorno);
            }

            // Motivo is empty when no evtTotal item had code 0, 1 or 2, and the caller then files
            // the reply under errors.
            reinf.Motivo = ret;
        }
    }
}
