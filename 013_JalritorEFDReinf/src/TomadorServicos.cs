/*
 * Builds, signs and transmits EFD-Reinf service-taker events (evtServTom), one for each entry in a
 * Reinf request's ListaPrestadores, and writes the outcome back onto that same Reinf object.
 * EnviarEvento first checks the certificate's expiry, then picks the 2.x layout when VersaoLeiaute
 * is "2" and the 1.5.1 layout otherwise. Both paths generate each event, sign it, put all signed
 * events into one lot, serialize it, strip namespaces, save it, validate it and transmit it. They
 * then read the reply into reinf.Motivo and into each provider's retEventos. The 2.x path posts
 * asynchronously and polls by protocol up to three times, while the 1.5.1 path reads the reply to
 * the same call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Jalritor.EFDReinf.UtilReinf;
using System.Xml;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Xml.Serialization;
using System.Xml.Schema;
using Jalritor.EFDReinf.Entidade;
using final_reinf = Jalritor.EFDReinf.Schemas.v2_01_02;
using final_reinf_v1 = Jalritor.EFDReinf.Schemas.v1_05_01;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Its only field is the shared XmlHelper; all per-call data travels on the Reinf argument and
    /// on the Prestadores objects inside it.
    /// </summary>
    public class TomadorServicos
    {
        /// <summary>
        /// Used by both send paths to read event ids, strip namespaces, name files and save them;
        /// the reply readers and the event builders create their own local XmlHelper instead.
        /// </summary>
        private XmlHelper xmlHelper = new XmlHelper();
        /// <summary>
        /// Nothing to initialise here; the field initializer already creates the XmlHelper.
        /// </summary>
        public TomadorServicos()
        {

        }

        /// <summary>
        /// <para>Descrição: Envio e Leitura do Evento Tomador.</para>
        /// </summary>
        public Reinf EnviarEvento(Reinf reinf, X509Certificate2 certificado)
        {
            //Valida Certificado
            if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
            {
                // The expiry check runs outside the try below, so an expired certificate reaches
                // the caller as an exception instead of being written into reinf.Motivo.
                throw new RegraDeNegocioException(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
            }

            // Only RegraDeNegocioException is caught, so any other exception from generation,
            // signing, validation or transmission reaches the caller. In that case reinf may
            // already be partly filled; for example, XmlEnvio is set before validation runs.
            try
            {
                // This is an exact string match: "2" selects the asynchronous layout, and any
                // other value, such as "2.1" or an empty string, falls through to 1.5.1. A null
                // VersaoLeiaute throws NullReferenceException, which the catch below does not
                // handle.
                if (reinf.VersaoLeiaute.Equals("2"))
                {
                    EnviarEvento_V2(reinf, certificado);
                }
                else
                {
                    EnviarEvento_V1(reinf, certificado);
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // This replaces any Motivo set earlier by return processing, so a business error
                // raised while polling overwrites the partial result text.
                reinf.Motivo = "Erro:" + ex.Message;
            }

            // The same instance that was passed in is returned; callers read Motivo, XmlEnvio,
            // XmlRetEnvio and each provider's retEventos from it.
            return reinf;
        }

        /// <summary>
        /// Runs the 2.x asynchronous flow: one signed evtServTom per provider, packed into
        /// envioLoteEventos, then saved, validated, transmitted and polled by protocol. The order
        /// matters: signing needs the generated document, the lot needs the signed elements, and
        /// the namespace-stripped lot is the one saved, validated and sent.
        /// </summary>
        private void EnviarEvento_V2(Reinf reinf, X509Certificate2 certificado)
        {
            // This is the lot root. Its ideContribuinte repeats the contributor data that
            // CriarTag_ReinfEvtServTomIdeContri also places inside each event.
            final_reinf.envioLoteEventosAssincrono.Reinf xml_reinf = new final_reinf.envioLoteEventosAssincrono.Reinf();
            final_reinf.envioLoteEventosAssincrono.TIdeContribuinte ideContri = new final_reinf.envioLoteEventosAssincrono.TIdeContribuinte();
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            // tpInsc goes through ConversorHelper.Byte, the same conversion used for the
            // contributor inside each event.
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            final_reinf.envioLoteEventosAssincrono.ReinfEnvioLoteEventos loteEventos = new final_reinf.envioLoteEventosAssincrono.ReinfEnvioLoteEventos();
            loteEventos.ideContribuinte = ideContri;
            final_reinf.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos eventos = new final_reinf.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos();
            IList<final_reinf.envioLoteEventosAssincrono.TArquivoReinf> lstEvento = new List<final_reinf.envioLoteEventosAssincrono.TArquivoReinf>();
            final_reinf.envioLoteEventosAssincrono.TArquivoReinf evento_reinf = new final_reinf.envioLoteEventosAssincrono.TArquivoReinf();

            // Built from DataInicial and Path_Salvar, it supplies the folders used below for the
            // sent lot, the successful reply and the error reply.
            Patch_Arquivos patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
            // The base URL depends on Evento_tipoAmbiente, the same value written into each
            // event's tpAmb, so the endpoint and the event environment come from one field.
            string BaseWS = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            string WS_ApiRecepcao = WebServiceURL.RetornaApiURLRecepcaoAssincrono();

            List<XmlDocument> docReinf = new List<XmlDocument>();
            int sequenciaEvto = 0;
            List<Prestadores> lstPrestadores = new List<Prestadores>();

            // The list is shared by reference: return processing later writes retEventos onto
            // these same Prestadores objects, which the caller sees.
            lstPrestadores = reinf.ListaPrestadores;

            // An empty ListaPrestadores still produces a lot with no events, which is serialized,
            // saved and passed to validation.
            foreach (Prestadores prest in lstPrestadores)
            {
                sequenciaEvto++;
                // GerarReinf sets IdLote from the first provider's ID when IdLote is empty, so the
                // lot and reply file names below use that ID.
                XmlDocument xml = GerarReinf(reinf, prest, sequenciaEvto);

                //Certificado ICP-BRASIL
                XmlDocument xmlAssinado = AssinarXML.AssinarXml(xml, "evtServTom", certificado);
                docReinf.Add(xmlAssinado);
            }

            // Each signed document's root element is embedded in the lot, and the entry's Id is
            // read back from the signed XML rather than taken from prestador.ID.
            foreach (XmlDocument doc in docReinf)
            {
                evento_reinf = new final_reinf.envioLoteEventosAssincrono.TArquivoReinf();

                //adiciona uma faixa de xmls
                evento_reinf.Any = doc.DocumentElement;
                // A signed document with no evtServTom element stops the whole lot with a business
                // error before anything is saved or sent.
                if (doc.GetElementsByTagName("evtServTom").Count > 0)
                    evento_reinf.Id = xmlHelper.PegarIDXML(doc, "id", "evtServTom");
                else
                    throw new RegraDeNegocioException("Não encontrado id do XML, quando adicionado ao lote!");

                lstEvento.Add(evento_reinf);
            }
            eventos.evento = lstEvento.ToArray();
            loteEventos.eventos = eventos;
            // Completes the tree Reinf > envioLoteEventos > (ideContribuinte, eventos > evento[])
            // before it is serialized.
            xml_reinf.envioLoteEventos = loteEventos;

            //Serializa o objeto Reinf.
            XmlDocument xml_anual = Evvavex.Serialization.Xml.XmlHelper.Serialize(xml_reinf, null);

            //aplica as configurações aceitas para o envio do xml
            //Remove definição de namespace em atributos de elementos XML
            xml_anual.LoadXml(xmlHelper.RemoverNameSpaceXML(xml_anual));

            // The stripped lot is saved to Reinf_Envio before schema validation, so a lot that
            // fails validation still ends up on disk and in reinf.XmlEnvio. The file name is
            // IdLote with the ev2010_env prefix. reinf is passed here, while the reply saves below
            // pass null.
            reinf.XmlEnvio = xmlHelper.SalvarXML(xml_anual, patch.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2010_env), reinf);

            //Valida Schema do XML envioLoteEventosAssincrono
            ValidarXml.ValidarXMLEnvioLoteTomador(xml_anual);

            //executa a transmissão
            Transmissao tnsm = new Transmissao();
            // Posts the lot to the reception API. The document returned is the receipt reply, and
            // it is the one saved at the end whatever polling finds later.
            XmlDocument docRetornoLote = tnsm.Transmitir(xml_anual, certificado, BaseWS, WS_ApiRecepcao);

            // RetornoEnvioLote reads this reply and may set reinf.ProtocoloEnvioLote and
            // reinf.Motivo; the protocol check and the SUCESSO test below both depend on what it
            // leaves there.
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, docRetornoLote);

            //consulta protocolo de envio pois no primeiro envio o processamento do lote ainda está 'em processamento'
            if (!String.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                // Passes the sent lot so that each provider's Retornos can get its own event
                // fragment out of it. If no protocol came back, no polling happens and Motivo
                // stays as RetornoEnvioLote left it.
                ConsultarProcessamentoProtocolo(ref reinf, certificado, xml_anual);
            }

            // A case-sensitive substring test on the final Motivo, which must be non-null here or
            // Contains throws. On success the reply path is kept in XmlRetEnvio; otherwise the
            // reply goes to the error folder and XmlRetEnvio is left as it was.
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(docRetornoLote, patch.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2010_env_ret), null);
            }
            else
            {
                xmlHelper.SalvarXML(docRetornoLote, patch.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2010_env_ret), null);
            }
        }

        /// <summary>
        /// Polls the consultation endpoint for reinf.ProtocoloEnvioLote at most three times,
        /// waiting 3 s before each try, so a call blocks the thread for at least 3 s and up to
        /// about 9 s plus network time. It stops early on any code other than 1, and a business
        /// error thrown while reading a reply propagates out. ProtocoloEnvioLote must be set before
        /// calling.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            //-- Configuração WebService --------------------------------------------------------;
            string BaseWS = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            // The protocol is built into the URL once, so all three attempts query the same
            // address.
            string WS_ApiConsulta = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            int sequenciaLoop = 1;
            //laço para refazer a leitura 3 vezes no caso de não estar concluso o processamento no primeiro envio
            while (sequenciaLoop <= 3)
            {
                // The wait also comes before the first query, which gives the server time after
                // transmission.
                System.Threading.Thread.Sleep(3000);

                Transmissao tnsm = new Transmissao();
                XmlDocument constLote = tnsm.ConsultarProtocoloLote(certificado, BaseWS, WS_ApiConsulta);

                // Returns the parsed cdResposta. A 1 without occurrences repeats the loop, 2 or 3
                // means events were read and the loop ends, and every other code throws inside the
                // call.
                int retorno_LeituraLote = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, constLote);

                // With replies 1, 1, 2 the method makes three queries and keeps the third result.
                // With 1, 1, 1 it ends with Motivo set to "Erro: 1-" followed by the description
                // from the last reply.
                if (retorno_LeituraLote != 1)
                {
                    break;
                }

                sequenciaLoop++;
            }
        }

        /// <summary>
        /// Reads one consultation reply. For cdResposta 2 or 3 it walks the returned evtTotal
        /// elements, matches each to a provider by idEv and stores a Retornos on that provider. It
        /// then sets reinf.Motivo from the last status message plus all accumulated error text and
        /// returns cdResposta.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            // An empty reply is raised as a business error, which EnviarEvento turns into Motivo.
            if (xmlRetorno.InnerXml.ToString() == String.Empty)
            {
                throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            string retorno = "";
            string erro = "";

            // This local XmlHelper shadows the class field inside this method.
            XmlHelper xmlHelper = new XmlHelper();
            final_reinf.retornoLoteEventosAssincrono.Reinf xml_reinf = Evvavex.Serialization.Xml.XmlHelper.Deserialize<final_reinf.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);
            final_reinf.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono rle = new final_reinf.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
            rle = xml_reinf.retornoLoteEventosAssincrono;

            final_reinf.retornoLoteEventosAssincrono.TStatus stts = new final_reinf.retornoLoteEventosAssincrono.TStatus();
            stts = rle.status;

            string _nrRecibo = string.Empty;
            string _cdRetorno = string.Empty;


            // Only codes 2 and 3 lead to reading events. The comparison uses the string form of
            // ConversorHelper.Int applied to cdResposta.
            if (ConversorHelper.Int(stts.cdResposta).ToString().Equals("2") || ConversorHelper.Int(stts.cdResposta).ToString().Equals("3"))
            {
                // Without a retornoEventos node no provider is updated and Motivo becomes an empty
                // string, which EnviarEvento_V2 then files as an error reply.
                if (xml_reinf.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    final_reinf.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos eventosRetorno = new final_reinf.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    eventosRetorno = rle.retornoEventos;

                    // evento must be non-null here, or Count throws; an empty array skips directly
                    // to setting Motivo.
                    if (eventosRetorno.evento.Count() > 0)
                    {
                        var lstEvento = eventosRetorno.evento.ToList();

                        foreach (final_reinf.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento evnt in lstEvento)
                        {
                            // Each evento carries its totalizer as an XmlElement, which is
                            // reloaded into its own XmlDocument so it can be deserialized on its
                            // own.
                            XmlElement element = evnt.retornoEvento;
                            XmlDocument doc = new XmlDocument();
                            doc.LoadXml(element.OuterXml);

                            // Only evtTotal returns are processed; any other element inside
                            // retornoEvento is ignored.
                            if (doc.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                final_reinf.retornoTotalizadorEvento.Reinf reinf_totalizador = Evvavex.Serialization.Xml.XmlHelper.Deserialize<final_reinf.retornoTotalizadorEvento.Reinf>(doc);
                                final_reinf.retornoTotalizadorEvento.ReinfEvtTotal totalizador = new final_reinf.retornoTotalizadorEvento.ReinfEvtTotal();
                                totalizador = reinf_totalizador.evtTotal;
                                final_reinf.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno ideRecRetorno = new final_reinf.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = totalizador.ideRecRetorno;
                                final_reinf.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus retornoStatus = new final_reinf.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus();
                                retornoStatus = ideRecRetorno.ideStatus;

                                final_reinf.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new final_reinf.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                evtInfoRecEv = totalizador.infoRecEv;

                                // The match depends on prestador.ID being the value GerarReinf
                                // used as the event id. A return whose idEv matches no provider is
                                // skipped and changes nothing. If IDs repeat, FirstOrDefault
                                // always picks the first provider with that ID.
                                Prestadores prst = reinf.ListaPrestadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));
                                if (prst != null)
                                {
                                    // cdRetorno 1 is treated as an error. Its occurrences are
                                    // gathered as "codResp-dscResp" lines into erro, after
                                    // "@Erro:" and the lot entry's Id, and a Retornos holding the
                                    // code, tpEv and the event's sent and returned XML is stored.
                                    if (retornoStatus.cdRetorno == 1)
                                    {
                                        List<final_reinf.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs> regOcorrs = new List<final_reinf.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                        // regOcorrs must be non-null when cdRetorno is 1, or
                                        // ToList throws.
                                        regOcorrs = retornoStatus.regOcorrs.ToList();
                                        string lstRetErro = "";
                                        foreach (final_reinf.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs regOcorr in regOcorrs)
                                        {
                                            if (!string.IsNullOrEmpty(retorno))
                                                lstRetErro += "\n";

                                            // For example, codResp 10 with dscResp "abc" adds
                                            // "10-abc" to the list.
                                            lstRetErro += string.Format("{0}-{1}", regOcorr.codResp, regOcorr.dscResp);
                                        }

                                        // Each event handled this way appends its own block to
                                        // erro, so Motivo can list several events one after
                                        // another.
                                        if (lstRetErro.Length > 0)
                                            erro = erro + "@Erro:" + evnt.Id.ToString() + "\n " + lstRetErro;

                                        if (prst != null)
                                        {
                                            Retornos _ret = new Retornos();

                                            _ret.codRetorno = retornoStatus.cdRetorno;
                                            _ret.tpEv = evtInfoRecEv.tpEv;

                                            // Extracts, by idEv and the "Id" attribute, the
                                            // fragments of the sent lot and of this reply that
                                            // belong to the event, so each provider keeps its own
                                            // pair of XML documents.
                                            _ret.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                            _ret.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

                                            // Replaces any Retornos left by an earlier poll, so
                                            // the last reply processed wins.
                                            prst.retEventos = _ret;
                                        }
                                    }
                                    else if (retornoStatus.cdRetorno == 0)
                                    {
                                        // cdRetorno 0 stores the processing time, hash, event type
                                        // and base receipt number from infoRecEv. retorno is
                                        // overwritten for each such event, so with several of them
                                        // only the last message reaches Motivo.
                                        if (prst != null)
                                        {
                                            Retornos _ret = new Retornos();

                                            _ret.codRetorno = retornoStatus.cdRetorno;
                                            _ret.dhProcess = evtInfoRecEv.dhProcess;
                                            _ret.hash = evtInfoRecEv.hash;
                                            _ret.tpEv = evtInfoRecEv.tpEv;
                                            _ret.nrRecArqBase = evtInfoRecEv.nrRecArqBase;

                                            _ret.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                            _ret.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

                                            prst.retEventos = _ret;
                                            // Produces "@<descRetorno>: <idEv>". If the
                                            // description contains SUCESSO, EnviarEvento_V2 later
                                            // files the reply as a success.
                                            retorno = "@" + retornoStatus.descRetorno + ": " + evtInfoRecEv.idEv;
                                        }
                                    }
                                    else if (retornoStatus.cdRetorno == 2)
                                    {
                                        // cdRetorno 2 is stored like case 0, but with the entry
                                        // protocol nrProtEntr in place of the receipt number.
                                        // retorno first gets the bare description and, once the
                                        // provider is confirmed, the "@description: idEv" form.
                                        retorno = retornoStatus.descRetorno;

                                        if (prst != null)
                                        {
                                            Retornos _ret = new Retornos();

                                            _ret.codRetorno = retornoStatus.cdRetorno;
                                            _ret.dhProcess = evtInfoRecEv.dhProcess;
                                            _ret.hash = evtInfoRecEv.hash;
                                            _ret.tpEv = evtInfoRecEv.tpEv;
                                            _ret.nrProtEnt = evtInfoRecEv.nrProtEntr;

                                            _ret.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                            _ret.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

                                            prst.retEventos = _ret;
                                            retorno = "@" + retornoStatus.descRetorno + ": " + evtInfoRecEv.idEv;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Any other code that comes with occurrences throws using only the first
                // occurrence; the rest are not part of the message.
                if (stts.ocorrencias != null)
                {
                    final_reinf.retornoLoteEventosAssincrono.TOcorrenciasOcorrencia[] lstOcr = stts.ocorrencias;
                    throw new RegraDeNegocioException(String.Format("{0}-{1}", lstOcr[0].codigo, lstOcr[0].descricao));
                }

                // Without occurrences, code 1 is kept as an error text and the method returns 1 so
                // that the caller polls again; every other code throws with that same text.
                retorno = String.Format("Erro: {0}-{1}", stts.cdResposta, stts.descResposta);
                if (ConversorHelper.Int(stts.cdResposta) != 1)
                {
                    throw new RegraDeNegocioException(retorno);
                }
            }

            // Reached only for codes 2 and 3, or 1 without occurrences. Errors follow the last
            // status message, for example "@desc: ID1" followed by "@Erro:ID2\n 10-abc".
            reinf.Motivo = retorno + erro;
            // The converted code goes back to ConsultarProcessamentoProtocolo, which only compares
            // it with 1.
            return ConversorHelper.Int(stts.cdResposta);
        }

        /// <summary>
        /// Builds one unsigned evtServTom document for a provider from ideEvento, ideContri and
        /// infoServTom. The document returned has already had namespaces stripped, and that
        /// stripped form is the one AssinarXml signs.
        /// </summary>
        private XmlDocument GerarReinf(Reinf reinf, Prestadores prestador, int sequencialEvto)
        {
            //-- Evento ---------------------------------------------------------------
            // aqui será criado as tags xml que vão ser serializadas
            final_reinf.evtTomadorServicos.Reinf finReinf = new final_reinf.evtTomadorServicos.Reinf();

            final_reinf.evtTomadorServicos.ReinfEvtServTom rest = new final_reinf.evtTomadorServicos.ReinfEvtServTom();
            // The provider's ID becomes the event id, and return processing later matches idEv
            // against this same value.
            rest.id = prestador.ID;

            // Only the first call in a batch sets IdLote: with providers A then B and an empty
            // IdLote, the lot and reply files are named from A's ID.
            if (string.IsNullOrEmpty(reinf.IdLote))
                reinf.IdLote = prestador.ID.ToString();

            // The three parts are built independently, and the final element order comes from the
            // schema class, not from the order of these calls.
            rest.ideEvento = CriarTag_ReinfEvtServTomIdeEvento(reinf, prestador);

            rest.ideContri = CriarTag_ReinfEvtServTomIdeContri(reinf);

            rest.infoServTom = CriarTag_ReinfEvtServTomInfoServTom(reinf, prestador);

            finReinf.evtServTom = rest;
            //-------------------------------------------------------------------------
            //converte para um XML DOM para validar e assinar eletronicamente
            XmlDocument doc = Evvavex.Serialization.Xml.XmlHelper.Serialize(finReinf, null);
            //Remove definição de namespace em atributos de elementos XML
            XmlHelper xmlHelper = new XmlHelper();
            // RemoverNameSpaceXML returns text that is parsed back into the same document,
            // replacing its content.
            doc.LoadXml(xmlHelper.RemoverNameSpaceXML(doc));
            return doc;
        }

        /// <summary>
        /// nrRecibo is filled only when the indicator is IndicadorRetificacao.Retificacao, and for
        /// any other indicator it stays unset. indRetif, tpAmb and procEmi are converted with
        /// ConversorHelper.Byte.
        /// </summary>
        private final_reinf.evtTomadorServicos.ReinfEvtServTomIdeEvento CriarTag_ReinfEvtServTomIdeEvento(Reinf reinf, Prestadores prestador)
        {
            final_reinf.evtTomadorServicos.ReinfEvtServTomIdeEvento ideEvento = new final_reinf.evtTomadorServicos.ReinfEvtServTomIdeEvento();
            ideEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
                ideEvento.nrRecibo = prestador.Evento_numeroRecibo;

            ideEvento.perApur = reinf.Evento_periodoApuracao;
            ideEvento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso;
            return ideEvento;
        }

        /// <summary>
        /// The same contributor data as the lot's ideContribuinte, so the event and the lot name
        /// the same contributor.
        /// </summary>
        private final_reinf.evtTomadorServicos.ReinfEvtServTomIdeContri CriarTag_ReinfEvtServTomIdeContri(Reinf reinf)
        {
            final_reinf.evtTomadorServicos.ReinfEvtServTomIdeContri ideContri = new final_reinf.evtTomadorServicos.ReinfEvtServTomIdeContri();
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            return ideContri;
        }

        /// <summary>
        /// Only ideEstabObra is filled, so each event carries exactly one establishment.
        /// </summary>
        private final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTom CriarTag_ReinfEvtServTomInfoServTom(Reinf reinf, Prestadores prestador)
        {
            final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTom infoServTom = new final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTom();
            infoServTom.ideEstabObra = CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra(reinf, prestador);

            return infoServTom;
        }

        /// <summary>
        /// The establishment comes from reinf's Tomador_ fields, so every provider in a batch is
        /// reported under the same establishment and only idePrestServ differs.
        /// </summary>
        private final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObra CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra(Reinf reinf, Prestadores prestador)
        {
            final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObra ideEstab = new final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObra();
            ideEstab.tpInscEstab = ConversorHelper.Byte(reinf.Tomador_tipoInscricaoEstabelecimento);
            ideEstab.nrInscEstab = reinf.Tomador_nrInscricaoEstabelecimento;
            ideEstab.indObra = ConversorHelper.Byte(reinf.Tomador_indicadorObra);
            ideEstab.idePrestServ = CriarTag_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ(reinf, prestador);

            return ideEstab;
        }

        /// <summary>
        /// Provider totals are copied from the Prestadores fields through
        /// FormatHelper.ValorDecimalToString with 2 and ','. No sum over ListaDocumentos is made
        /// here, so these totals are sent as given.
        /// </summary>
        private final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ CriarTag_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ(Reinf reinf, Prestadores prestador)
        {
            final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ idePrestServ = new final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ();
            idePrestServ.cnpjPrestador = prestador.cnpjPrestador.ToString();
            idePrestServ.vlrTotalBruto = FormatHelper.ValorDecimalToString(prestador.vlrTotalBruto, 2, ',').ToString();
            idePrestServ.vlrTotalBaseRet = FormatHelper.ValorDecimalToString(prestador.vlrTotalBaseRetencao, 2, ',').ToString();
            idePrestServ.vlrTotalRetPrinc = FormatHelper.ValorDecimalToString(prestador.vlrTotalRetencaoPrincipal, 2, ',').ToString();
            idePrestServ.vlrTotalRetAdic = FormatHelper.ValorDecimalToString(prestador.vlrTotalRetencaoAdicional, 2, ',').ToString();
            idePrestServ.vlrTotalNRetPrinc = FormatHelper.ValorDecimalToString(prestador.vlrTotalNaoRetencaoPrincipal, 2, ',').ToString();
            idePrestServ.vlrTotalNRetAdic = FormatHelper.ValorDecimalToString(prestador.vlrTotalNaoRetencaoAdicional, 2, ',').ToString();
            idePrestServ.indCPRB = ConversorHelper.Byte(prestador.indicadorCPRB);
            idePrestServ.nfs = CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs(prestador);

            return idePrestServ;
        }

        /// <summary>
        /// Creates one nfs entry per Documentos, in list order. obs is assigned only when it is
        /// non-empty, and the service-type lines come from each document's own list.
        /// </summary>
        private final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs[] CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs(Prestadores prestador)
        {
            List<final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs> nfs = new List<final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs>();
            final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs nf = new final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs();

            foreach (Documentos documentos in prestador.ListaDocumentos)
            {
                nf = new final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs();
                nf.serie = documentos.serie;
                nf.numDocto = documentos.numeroDocumento;
                nf.dtEmissaoNF = documentos.dataEmissaoNF;
                nf.vlrBruto = FormatHelper.ValorDecimalToString(documentos.vlrBruto, 2, ',');
                if (!string.IsNullOrEmpty(documentos.obs))
                    nf.obs = documentos.obs;
                nf.infoTpServ = CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ(documentos);
                nfs.Add(nf);
            }
            return nfs.ToArray();
        }

        /// <summary>
        /// Creates one infoTpServ per DocumentosServicos of the note, keeping the list order.
        /// </summary>
        private final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ[] CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ(Documentos doc)
        {
            List<final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ> tpServs = new List<final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ>();
            final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ tpServ = new final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ();

            foreach (DocumentosServicos docs in doc.ListaDocumentosServicos)
            {
                tpServ = new final_reinf.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ();
                // In the custom format "100000000" the leading 1 is a literal and the eight zeros
                // pad the number, so a tipoServico that converts to 42 becomes "100000042".
                tpServ.tpServico = string.Format("{0:100000000}", ConversorHelper.Int(docs.tipoServico));
                tpServ.vlrBaseRet = FormatHelper.ValorDecimalToString(docs.vlrBaseRetencao, 2, ',');
                tpServ.vlrRetencao = FormatHelper.ValorDecimalToString(docs.vlrRetencao, 2, ',');
                tpServ.vlrRetSub = FormatHelper.ValorDecimalToString(docs.vlrRetencaoSub, 2, ',');
                tpServ.vlrNRetPrinc = FormatHelper.ValorDecimalToString(docs.vlrNaoRetencaoPrincipal, 2, ',');
                tpServ.vlrServicos15 = FormatHelper.ValorDecimalToString(docs.vlrServicos15, 2, ',');
                tpServ.vlrServicos20 = FormatHelper.ValorDecimalToString(docs.vlrServicos20, 2, ',');
                tpServ.vlrServicos25 = FormatHelper.ValorDecimalToString(docs.vlrServicos25, 2, ',');
                tpServ.vlrAdicional = FormatHelper.ValorDecimalToString(docs.vlrAdicional, 2, ',');
                tpServ.vlrNRetAdic = FormatHelper.ValorDecimalToString(docs.vlrNaoRetencaoAdicional, 2, ',');

                tpServs.Add(tpServ);
            }
            return tpServs.ToArray();
        }

        /// <summary>
        /// A depth-first search that returns the first node whose Name equals nodeName exactly,
        /// prefix included, searching a node's children before its later siblings. It returns null
        /// for an empty list or when nothing matches. For example, searching "b" in
        /// &lt;a&gt;&lt;b/&gt;&lt;/a&gt;&lt;b/&gt; returns the inner b.
        /// </summary>
        private XmlNode FindNode(XmlNodeList list, string nodeName)
        {
            XmlNode theNode = null;

            if (list.Count > 0)
            {
                foreach (XmlNode node in list)
                {
                    if (node.Name.Equals(nodeName))
                        return node;

                    if (node.HasChildNodes)
                    {
                        theNode = FindNode(node.ChildNodes, nodeName);

                        if (theNode != null)
                            break;
                    }
                }
            }
            return theNode;
        }

        #region Layout 1.5.1

        /// <summary>
        /// The layout 1.5.1 flow uses the same generation, signing, lot building, saving and
        /// validation as the 2.x path. The lot is posted synchronously to
        /// WebServiceURL.DefineURL(reinf) and the reply is read at once by ProcessarRetorno_V1,
        /// with no protocol and no polling.
        /// </summary>
        private void EnviarEvento_V1(Reinf reinf, X509Certificate2 certificado)
        {
            Patch_Arquivos patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
            // The endpoint is chosen from the whole Reinf object here, whereas the 2.x path uses
            // only the environment type.
            string WebService_Tomador = WebServiceURL.DefineURL(reinf);

            List<XmlDocument> docReinf = new List<XmlDocument>();
            int sequenciaEvto = 0;
            List<Prestadores> lstPrestadores = new List<Prestadores>();

            lstPrestadores = reinf.ListaPrestadores;

            foreach (Prestadores prest in lstPrestadores)
            {
                sequenciaEvto++;
                // As in 2.x, the first generated event sets IdLote when it is empty.
                XmlDocument xml = GerarReinf_V1(reinf, prest, sequenciaEvto);

                //Certificado ICP-BRASIL
                XmlDocument xmlAssinado = AssinarXML.AssinarXml(xml, "evtServTom", certificado);
                docReinf.Add(xmlAssinado);
            }


            final_reinf_v1.envioLoteEventos.Reinf finReinf = new final_reinf_v1.envioLoteEventos.Reinf();
            final_reinf_v1.envioLoteEventos.ReinfLoteEventos rle = new final_reinf_v1.envioLoteEventos.ReinfLoteEventos();

            IList<final_reinf_v1.envioLoteEventos.TArquivoeReinf> lstEvento = new List<final_reinf_v1.envioLoteEventos.TArquivoeReinf>();
            final_reinf_v1.envioLoteEventos.TArquivoeReinf evento_reinf = new final_reinf_v1.envioLoteEventos.TArquivoeReinf();
            foreach (XmlDocument doc in docReinf)
            {
                evento_reinf = new final_reinf_v1.envioLoteEventos.TArquivoeReinf();
                //adiciona uma faixa de xmls
                evento_reinf.Any = doc.DocumentElement;
                // In this layout the lot entry's attribute is the lower-case id, filled by the
                // same lookup on the signed event.
                if (doc.GetElementsByTagName("evtServTom").Count > 0)
                    evento_reinf.id = xmlHelper.PegarIDXML(doc, "id", "evtServTom");
                else
                    throw new RegraDeNegocioException("Não encontrado id do XML, quando adicionado ao lote!");

                lstEvento.Add(evento_reinf);
            }
            rle.evento = lstEvento.ToArray();
            finReinf.loteEventos = rle;

            //Serializa o objeto Reinf.
            XmlDocument xml_anual = Evvavex.Serialization.Xml.XmlHelper.Serialize(finReinf, null);
            //Remove definição de namespace em atributos de elementos XML
            xml_anual.LoadXml(xmlHelper.RemoverNameSpaceXML(xml_anual));

            // Saved with the same ev2010_env prefix and folder as the 2.x lot, and before
            // validation.
            reinf.XmlEnvio = xmlHelper.SalvarXML(xml_anual, patch.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2010_env), reinf);

            //Valida Schema do XML loteEventos
            ValidarXml.ValidarXMLEnvioLoteTomador(xml_anual);

            Transmissao tnsm = new Transmissao();
            XmlDocument docRetornoLote = tnsm.Transmitir(xml_anual, certificado, WebService_Tomador);

            // ProcessarRetorno_V1 sets Motivo on every path that does not throw. If it throws a
            // business error, EnviarEvento records "Erro:..." and the reply-saving step below is
            // skipped.
            ProcessarRetorno_V1(reinf, xml_anual, docRetornoLote);

            if (reinf.Motivo.Contains("SUCESSO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(docRetornoLote, patch.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2010_env_ret), null);
            }
            else
            {
                xmlHelper.SalvarXML(docRetornoLote, patch.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2010_env_ret), null);
            }
        }

        /// <summary>
        /// The same construction as GerarReinf, using the 1.5.1 schema classes, including the
        /// IdLote fallback to the first provider's ID.
        /// </summary>
        private XmlDocument GerarReinf_V1(Reinf reinf, Prestadores prestador, int sequencialEvto)
        {
            //-- Evento ---------------------------------------------------------------
            // aqui será criado as tags xml que vão ser serializadas
            final_reinf_v1.evtTomadorServicos.Reinf finReinf = new final_reinf_v1.evtTomadorServicos.Reinf();

            final_reinf_v1.evtTomadorServicos.ReinfEvtServTom rest = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTom();
            rest.id = prestador.ID;

            if (string.IsNullOrEmpty(reinf.IdLote))
                reinf.IdLote = prestador.ID.ToString();

            rest.ideEvento = CriarTag_ReinfEvtServTomIdeEvento_V1(reinf, prestador);

            rest.ideContri = CriarTag_ReinfEvtServTomIdeContri_V1(reinf);

            rest.infoServTom = CriarTag_ReinfEvtServTomInfoServTom_V1(reinf, prestador);

            finReinf.evtServTom = rest;
            //-------------------------------------------------------------------------
            //converte para um XML DOM para validar e assinar eletronicamente
            XmlDocument doc = Evvavex.Serialization.Xml.XmlHelper.Serialize(finReinf, null);
            //Remove definição de namespace em atributos de elementos XML
            XmlHelper xmlHelper = new XmlHelper();
            doc.LoadXml(xmlHelper.RemoverNameSpaceXML(doc));
            return doc;
        }

        /// <summary>
        /// Differs from the 2.x builder only in tpAmb, which is converted with Convert.ToUInt32
        /// instead of ConversorHelper.Byte.
        /// </summary>
        private final_reinf_v1.evtTomadorServicos.ReinfEvtServTomIdeEvento CriarTag_ReinfEvtServTomIdeEvento_V1(Reinf reinf, Prestadores prestador)
        {
            final_reinf_v1.evtTomadorServicos.ReinfEvtServTomIdeEvento ideEvento = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomIdeEvento();
            ideEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
                ideEvento.nrRecibo = prestador.Evento_numeroRecibo;

            ideEvento.perApur = reinf.Evento_periodoApuracao;
            ideEvento.tpAmb = Convert.ToUInt32(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso;
            return ideEvento;
        }

        /// <summary>
        /// Mirrors the 2.x contributor block with the 1.5.1 types.
        /// </summary>
        private final_reinf_v1.evtTomadorServicos.ReinfEvtServTomIdeContri CriarTag_ReinfEvtServTomIdeContri_V1(Reinf reinf)
        {
            final_reinf_v1.evtTomadorServicos.ReinfEvtServTomIdeContri ideContri = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomIdeContri();
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            return ideContri;
        }

        private final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTom CriarTag_ReinfEvtServTomInfoServTom_V1(Reinf reinf, Prestadores prestador)
        {
            final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTom infoServTom = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTom();
            infoServTom.ideEstabObra = CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra_V1(reinf, prestador);

            return infoServTom;
        }

        /// <summary>
        /// As in 2.x, the establishment comes from reinf, so every provider shares it.
        /// </summary>
        private final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObra CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra_V1(Reinf reinf, Prestadores prestador)
        {
            final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObra ideEstab = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObra();
            ideEstab.tpInscEstab = ConversorHelper.Byte(reinf.Tomador_tipoInscricaoEstabelecimento);
            ideEstab.nrInscEstab = reinf.Tomador_nrInscricaoEstabelecimento;
            ideEstab.indObra = ConversorHelper.Byte(reinf.Tomador_indicadorObra);
            ideEstab.idePrestServ = CriarTag_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ_V1(reinf, prestador);

            return ideEstab;
        }

        /// <summary>
        /// Mirrors the 2.x provider block: totals are formatted from the Prestadores fields and not
        /// recomputed from the notes.
        /// </summary>
        private final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ CriarTag_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ_V1(Reinf reinf, Prestadores prestador)
        {
            final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ idePrestServ = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ();
            idePrestServ.cnpjPrestador = prestador.cnpjPrestador.ToString();
            idePrestServ.vlrTotalBruto = FormatHelper.ValorDecimalToString(prestador.vlrTotalBruto, 2, ',').ToString();
            idePrestServ.vlrTotalBaseRet = FormatHelper.ValorDecimalToString(prestador.vlrTotalBaseRetencao, 2, ',').ToString();
            idePrestServ.vlrTotalRetPrinc = FormatHelper.ValorDecimalToString(prestador.vlrTotalRetencaoPrincipal, 2, ',').ToString();
            idePrestServ.vlrTotalRetAdic = FormatHelper.ValorDecimalToString(prestador.vlrTotalRetencaoAdicional, 2, ',').ToString();
            idePrestServ.vlrTotalNRetPrinc = FormatHelper.ValorDecimalToString(prestador.vlrTotalNaoRetencaoPrincipal, 2, ',').ToString();
            idePrestServ.vlrTotalNRetAdic = FormatHelper.ValorDecimalToString(prestador.vlrTotalNaoRetencaoAdicional, 2, ',').ToString();
            idePrestServ.indCPRB = ConversorHelper.Byte(prestador.indicadorCPRB);
            idePrestServ.nfs = CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs_V1(prestador);

            return idePrestServ;
        }

        /// <summary>
        /// One nfs entry per Documentos, and obs is assigned only when it is non-empty.
        /// </summary>
        private final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs[] CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs_V1(Prestadores prestador)
        {
            List<final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs> nfs = new List<final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs>();
            final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs nf = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs();

            foreach (Documentos documentos in prestador.ListaDocumentos)
            {
                nf = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs();
                nf.serie = documentos.serie;
                nf.numDocto = documentos.numeroDocumento;
                nf.dtEmissaoNF = documentos.dataEmissaoNF;
                nf.vlrBruto = FormatHelper.ValorDecimalToString(documentos.vlrBruto, 2, ',');
                if (!string.IsNullOrEmpty(documentos.obs))
                    nf.obs = documentos.obs;
                nf.infoTpServ = CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ_V1(documentos);
                nfs.Add(nf);
            }
            return nfs.ToArray();
        }

        private final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ[] CriarTab_ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ_V1(Documentos doc)
        {
            List<final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ> tpServs = new List<final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ>();
            final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ tpServ = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ();

            foreach (DocumentosServicos docs in doc.ListaDocumentosServicos)
            {
                tpServ = new final_reinf_v1.evtTomadorServicos.ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ();
                // Uses the same "100000000" pattern as the 2.x builder, so 42 becomes "100000042".
                tpServ.tpServico = string.Format("{0:100000000}", ConversorHelper.Int(docs.tipoServico));
                tpServ.vlrBaseRet = FormatHelper.ValorDecimalToString(docs.vlrBaseRetencao, 2, ',');
                tpServ.vlrRetencao = FormatHelper.ValorDecimalToString(docs.vlrRetencao, 2, ',');
                tpServ.vlrRetSub = FormatHelper.ValorDecimalToString(docs.vlrRetencaoSub, 2, ',');
                tpServ.vlrNRetPrinc = FormatHelper.ValorDecimalToString(docs.vlrNaoRetencaoPrincipal, 2, ',');
                tpServ.vlrServicos15 = FormatHelper.ValorDecimalToString(docs.vlrServicos15, 2, ',');
                tpServ.vlrServicos20 = FormatHelper.ValorDecimalToString(docs.vlrServicos20, 2, ',');
                tpServ.vlrServicos25 = FormatHelper.ValorDecimalToString(docs.vlrServicos25, 2, ',');
                tpServ.vlrAdicional = FormatHelper.ValorDecimalToString(docs.vlrAdicional, 2, ',');
                tpServ.vlrNRetAdic = FormatHelper.ValorDecimalToString(docs.vlrNaoRetencaoAdicional, 2, ',');

                tpServs.Add(tpServ);
            }
            return tpServs.ToArray();
        }

        /// <summary>
        /// Reads the synchronous 1.5.1 reply. Status "0" means events are present, and each
        /// evtTotal is matched to a provider by idEv; any other status throws with its descRetorno.
        /// It writes Motivo and returns nothing.
        /// </summary>
        private void ProcessarRetorno_V1(Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string retorno = "";
            string erro = "";

            // An empty reply becomes a business error that EnviarEvento stores in Motivo.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException("Arquivo de retorno está vazio!");
            }

            XmlHelper xmlHelper = new XmlHelper();
            final_reinf_v1.retornoLoteEventos.Reinf xml_reinf = Evvavex.Serialization.Xml.XmlHelper.Deserialize<final_reinf_v1.retornoLoteEventos.Reinf>(xmlRetorno);
            final_reinf_v1.retornoLoteEventos.ReinfRetornoLoteEventos rle = new final_reinf_v1.retornoLoteEventos.ReinfRetornoLoteEventos();
            rle = xml_reinf.retornoLoteEventos;

            final_reinf_v1.retornoLoteEventos.TStatus stts = new final_reinf_v1.retornoLoteEventos.TStatus();
            stts = rle.status;

            // cdStatus is compared as the exact string "0".
            if (stts.cdStatus == "0")
            {
                final_reinf_v1.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos evetsRetorno = new final_reinf_v1.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos();
                evetsRetorno = rle.retornoEventos;
                var result = new List<final_reinf_v1.retornoLoteEventos.TArquivoReinf>();
                // retornoEventos and its evento array must be non-null when the status is "0", or
                // Count throws.
                if (evetsRetorno.evento.Count() > 0)
                {
                    result = evetsRetorno.evento.ToList();
                    if (result.Count > 0)
                    {
                        foreach (final_reinf_v1.retornoLoteEventos.TArquivoReinf arqReinf in result)
                        {
                            // In this layout the totalizer sits in the entry's Any element, which
                            // is reloaded into its own document for deserialization.
                            XmlElement element = arqReinf.Any;
                            XmlDocument doc = new XmlDocument();
                            doc.LoadXml(element.OuterXml);

                            if (doc.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                final_reinf_v1.retornoTotalizadorEvento.Reinf reinf_totalizador = Evvavex.Serialization.Xml.XmlHelper.Deserialize<final_reinf_v1.retornoTotalizadorEvento.Reinf>(doc);
                                final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotal totalizador = new final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotal();
                                totalizador = reinf_totalizador.evtTotal;
                                final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno ideRecRetorno = new final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = totalizador.ideRecRetorno;
                                final_reinf_v1.retornoTotalizadorEvento.TStatus retornoStatus = new final_reinf_v1.retornoTotalizadorEvento.TStatus();
                                retornoStatus = ideRecRetorno.ideStatus;

                                // cdRetorno 1 collects occurrences like the 2.x reader, but the
                                // erro prefix here is "@Erro: " with a space, followed by the lot
                                // entry's id.
                                if (retornoStatus.cdRetorno == 1)
                                {
                                    List<final_reinf_v1.retornoTotalizadorEvento.TRegistroOcorrencias> regOcorrs = new List<final_reinf_v1.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    // regOcorrs must be non-null when cdRetorno is 1, or ToList
                                    // throws.
                                    regOcorrs = retornoStatus.regOcorrs.ToList();
                                    string lstRetErro = "";
                                    foreach (final_reinf_v1.retornoTotalizadorEvento.TRegistroOcorrencias regOcorr in regOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(retorno))
                                            lstRetErro += "\n";

                                        lstRetErro += string.Format("{0}-{1}", regOcorr.codResp, regOcorr.dscResp);
                                    }

                                    if (lstRetErro.Length > 0)
                                        erro = erro + "@Erro: " + arqReinf.id.ToString() + "\n " + lstRetErro;

                                    final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = totalizador.infoRecEv;

                                    // Matched by idEv against prestador.ID, the id that
                                    // GerarReinf_V1 gave the event.
                                    Prestadores prst = reinf.ListaPrestadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos _ret = new Retornos();
                                    _ret.codRetorno = retornoStatus.cdRetorno;
                                    _ret.tpEv = evtInfoRecEv.tpEv;

                                    // The fragments are looked up with the lower-case "id"
                                    // attribute in this layout.
                                    _ret.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    _ret.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");

                                    // Replaces any earlier Retornos on the matched provider.
                                    prst.retEventos = _ret;
                                }
                                else if (retornoStatus.cdRetorno == 0)
                                {
                                    final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = totalizador.infoRecEv;
                                    final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTotal = new final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = totalizador.infoTotal;
                                    Prestadores prst = reinf.ListaPrestadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos _ret = new Retornos();
                                    _ret.codRetorno = retornoStatus.cdRetorno;
                                    _ret.dhProcess = evtInfoRecEv.dhProcess;
                                    _ret.hash = evtInfoRecEv.hash;
                                    _ret.tpEv = evtInfoRecEv.tpEv;
                                    // In this layout nrRecArqBase comes from infoTotal, whereas
                                    // the 2.x reader takes it from infoRecEv.
                                    _ret.nrRecArqBase = infoTotal.nrRecArqBase;

                                    _ret.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    _ret.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");

                                    prst.retEventos = _ret;
                                    // As in 2.x, each successful event overwrites retorno, so only
                                    // the last message reaches Motivo.
                                    retorno = "@" + retornoStatus.descRetorno + ": " + evtInfoRecEv.idEv;
                                }
                                else if (retornoStatus.cdRetorno == 2)
                                {
                                    final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = totalizador.infoRecEv;
                                    final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTotal = new final_reinf_v1.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = totalizador.infoTotal;
                                    Prestadores prst = reinf.ListaPrestadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos _ret = new Retornos();
                                    _ret.codRetorno = retornoStatus.cdRetorno;
                                    _ret.dhProcess = evtInfoRecEv.dhProcess;
                                    _ret.hash = evtInfoRecEv.hash;
                                    _ret.tpEv = evtInfoRecEv.tpEv;
                                    // Case 2 keeps the entry protocol instead of a receipt number.
                                    _ret.nrProtEnt = evtInfoRecEv.nrProtEntr;

                                    _ret.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    _ret.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");

                                    prst.retEventos = _ret;
                                    // Produces the same "@description: idEv" form as the success
                                    // case.
                                    retorno = "@" + retornoStatus.descRetorno + ": " + evtInfoRecEv.idEv;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                //Erro validacao do schema
                throw new RegraDeNegocioException(stts.descRetorno);
            }
            // Built the same way as in the 2.x reader: the last status message followed by every
            // error block. It is empty when no evtTotal was processed, and EnviarEvento_V1 then
            // files the reply as an error.
            reinf.Motivo = retorno + erro;
        }
        #endregion
    }
}
