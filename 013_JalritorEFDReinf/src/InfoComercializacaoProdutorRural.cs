/*
 * Builds one EFD-Reinf rural producer commercialization event (evtComProd), signs it, wraps it
 * alone in a batch, saves and validates the batch, sends it, and records the outcome on the Reinf
 * entity that was passed in. EnviarEvento checks the certificate's expiry and then picks a path by
 * VersaoLeiaute: "2" uses the v2_01_02 schemas and follows the send with protocol polling, while
 * any other value uses the v1_05_01 schemas and reads the send response directly. Each path fills
 * reinf.IdLote while building the event, so the batch entry Id and the saved file names can only
 * be computed after that step. Results come back only through the reinf object: XmlEnvio,
 * XmlRetEnvio, Motivo and evtComercializacaoProdutorRural.ID/retEventos. Whether Motivo contains
 * "SUCESSO" decides which folder the response file is saved in.
 */
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;
using System.Xml.Serialization;
using XmlHelper = Evvavex.Serialization.Xml.XmlHelper;

namespace Jalritor.EFDReinf
{ 
    /// <summary>
    /// Holds no per-call state apart from the shared helper instance, so one instance can serve
    /// repeated EnviarEvento calls.
    /// </summary>
    public class InfoComercializacaoProdutorRural
    {
        /// <summary>
        /// Used by both send paths to strip namespaces and to save files; GerarReinf, GerarReinf_V1
        /// and the two return processors each create their own local XmlHelper instead.
        /// </summary>
        private Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new Jalritor.EFDReinf.UtilReinf.XmlHelper();

        public InfoComercializacaoProdutorRural()
        { }

        /// <summary>
        /// Returns the same reinf instance it was given, after mutating it. An expired certificate
        /// throws straight to the caller, because that check sits outside the try. A
        /// RegraDeNegocioException raised while sending is turned into Motivo, and any other
        /// exception type propagates.
        /// </summary>
        public Jalritor.EFDReinf.Entidade.Reinf EnviarEvento(Jalritor.EFDReinf.Entidade.Reinf reinf, X509Certificate2 certificado)
        {
            // Parses the certificate's expiration string and compares it with local time. For
            // example, a certificate that expired yesterday throws "Certificado Vencido em <date>"
            // before any XML is built or any file is written.
            if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now) { throw new RegraDeNegocioException(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString())); }

            try
            {
                // Exact ordinal match on the string "2". Values such as "2.0" or " 2" take the v1
                // path. A null VersaoLeiaute throws a NullReferenceException, which this catch
                // does not handle.
                if (reinf.VersaoLeiaute.Equals("2"))
                    EnviarEvento_V2(reinf, certificado);
                else
                    EnviarEvento_V1(reinf, certificado);

            }
            catch (RegraDeNegocioException ex) { reinf.Motivo = "Erro:" + ex.Message; }

            return reinf;
        }

        /// <summary>
        /// The order matters: build, then sign, wrap, save the request, validate, transmit, process
        /// the send response, optionally poll, and finally save the response. An exception at any
        /// step skips every later step, including saving the response.
        /// </summary>
        private void EnviarEvento_V2(Jalritor.EFDReinf.Entidade.Reinf reinf, X509Certificate2 certificado)
        {
            // Supplies the three target folders used below (Reinf_Envio, Reinf_EnvioRetorno,
            // Reinf_EnvioRetornoErros), derived from the period start date and the save root.
            Patch_Arquivos patch_arquivos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
            // The environment code picks the base URL. ConsultarProcessamentoProtocolo recomputes
            // the same value for each query.
            string baseUrl = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            string apiUrl = WebServiceURL.RetornaApiURLRecepcaoAssincrono();
            XmlDocument xmldoc = GerarReinf(reinf);

            // Signs the document, with "evtComProd" naming the element the signature targets. The
            // signed document, not xmldoc, is what gets embedded in the batch.
            XmlDocument xmlSig = AssinarXML.AssinarXml(xmldoc, "evtComProd", certificado);

            // The outer batch carries the contributor identification separately from the one
            // inside the signed event, so both are filled from the same Contribuinte fields.
            Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf _envioLote = new Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf();
            Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte ideContribuinte = new Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte();

            ideContribuinte.nrInsc = reinf.Contribuinte_nrInscricao;
            // tpInsc goes through ConversorHelper.Byte here, just as it does in the event's
            // ideContri.
            ideContribuinte.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);

            Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventos envioLoteEventos = new Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventos();
            envioLoteEventos.ideContribuinte = ideContribuinte;
            Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos events = new Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos();
            // The batch always holds exactly one entry: this event.
            IList<Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf> lst = new List<Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf>();
            Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf arquivo = new Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf();
            // The signed document's root element becomes the entry content. Its Id reuses IdLote,
            // which equals the event id, so the entry and the event share one identifier.
            arquivo.Any = xmlSig.DocumentElement;
            arquivo.Id = reinf.IdLote.ToString();
            lst.Add(arquivo);

            // Converts the one-element list into the array the schema class expects.
            events.evento = lst.ToArray();
            envioLoteEventos.eventos = events;
            _envioLote.envioLoteEventos = envioLoteEventos;

            // Serialized with null namespaces, then rewritten on the next line.
            XmlDocument xmlReinfEnvio = XmlHelper.Serialize(_envioLote, null);

            // LoadXml replaces the whole document with the namespace-stripped string. This happens
            // before saving, validation and transmission, so all three see the stripped form.
            xmlReinfEnvio.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlReinfEnvio));

            //Salva o XML na pasta e salva o caminho dentro da classe reinf - pasta Reinf_Envio
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlReinfEnvio, patch_arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2050_env), reinf);

            //Valida XMl de envio
            ValidarXml.ValidarXMLEnvioLoteProdutorRural(xmlReinfEnvio);

            //Realiza o envio do XMl e salva o retorno dentro da pasta Reinf_EnvioRetorno
            Transmissao transmissao = new Transmissao();
            // The send response document is passed to the send-response processor first. It is
            // only saved to disk at the end, once Motivo is known.
            XmlDocument xmlretEnvio = transmissao.Transmitir(xmlReinfEnvio, certificado, baseUrl, apiUrl);

            //Realia a consulta dos dados do XML de retorno
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, xmlretEnvio);

            // Polling happens only if processing the send response left a non-blank protocol
            // number. Otherwise Motivo is whatever that processing set.
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                // Passes the full stripped batch, not the bare signed event, so PegarXML can
                // locate the event inside it by its Id attribute.
                ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlReinfEnvio);
            }

            // An ordinal, case-sensitive search anywhere in Motivo. Only the success branch
            // records the saved path in reinf.XmlRetEnvio. In the error branch the file is
            // written, but XmlRetEnvio keeps its previous value.
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                //-Salva o retornodentro da pasta Reinf_EnvioRetorno, e salva o caminho dentro da classe reinf
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(xmlretEnvio, patch_arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2050_env_ret));
            }
            else
            {
                //Salva o retorno dentro da pasta Reinf_EnvioRetorno_Erros
                xmlHelper.SalvarXML(xmlretEnvio, patch_arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2050_env_ret));
            }
        }

        /// <summary>
        /// Queries the protocol up to three times, sleeping 3 seconds before each query, so the
        /// calling thread can block for about 9 seconds plus request time. If the status is still 1
        /// after the third query, Motivo ends as "Erro: 1-&lt;descResposta&gt;", which sends the
        /// response to the error folder.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Jalritor.EFDReinf.Entidade.Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            for (int i = 1; i <= 3; i++)
            {
                // The sleep also comes before the first query, so the server gets time to process
                // the batch before it is asked.
                Thread.Sleep(3000);
                string baseUrl = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
                // Nothing in the loop changes Evento_tipoAmbiente or ProtocoloEnvioLote, so every
                // iteration builds the same URLs.
                string apiUrl = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);
                Transmissao transmissao = new Transmissao();
                XmlDocument xmlretEnvio = transmissao.ConsultarProtocoloLote(certificado, baseUrl, apiUrl);
                // Exceptions thrown while processing the query end the loop and propagate. A
                // RegraDeNegocioException is then turned into Motivo by EnviarEvento.
                int codResposta = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, xmlretEnvio);

                // Status 1 keeps polling. Codes other than 1, 2 and 3 have already thrown inside
                // the processor, so in practice this break fires on 2 or 3.
                if (codResposta != 1) { break; }
            }
        }

        /// <summary>
        /// Builds the v2 event tree through the CriarTag helpers and returns it serialized and
        /// namespace-stripped, ready to be signed.
        /// </summary>
        private XmlDocument GerarReinf(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v2_01_02.evtInfoProdRural.Reinf _reinf = new Schemas.v2_01_02.evtInfoProdRural.Reinf();
            Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProd evento = new Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProd();

            // The entity's ID becomes both the event id and reinf.IdLote. The send path later uses
            // IdLote for the batch entry Id and the file names.
            evento.id = reinf.evtComercializacaoProdutorRural.ID.ToString();
            reinf.IdLote = evento.id.ToString();

            evento.ideContri = CriarTag_ReinfEvtComProdIdeContri(reinf);
            evento.ideEvento = CriarTag_ReinfEvtComProdIdeEvento(reinf);
            evento.infoComProd = CriarTag_ReinfEvtComProdInfoComProd(reinf);

            _reinf.evtComProd = evento;

            XmlDocument xmldoc = XmlHelper.Serialize(_reinf, (XmlSerializerNamespaces)null);

            Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
            xmldoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmldoc));

            return xmldoc;
        }

        /// <summary>
        /// Copies the contributor inscription type (as a byte) and number (as text) into the
        /// event's ideContri.
        /// </summary>
        private Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdIdeContri CriarTag_ReinfEvtComProdIdeContri(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdIdeContri ideContri = new Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdIdeContri();
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao.ToString();

            return ideContri;
        }

        /// <summary>
        /// Fills ideEvento from the reinf period, environment, emission process and process version
        /// fields.
        /// </summary>
        private Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdIdeEvento CriarTag_ReinfEvtComProdIdeEvento(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdIdeEvento ideEvento = new Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdIdeEvento();

            ideEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            // The receipt number is set only for a rectification. For an original event, nrRecibo
            // is left unset, even if Evento_numeroRecibo holds a value.
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
                ideEvento.nrRecibo = reinf.evtComercializacaoProdutorRural.Evento_numeroRecibo;
            ideEvento.perApur = reinf.Evento_periodoApuracao;
            // The v2 builder converts the environment with ConversorHelper.Byte, while
            // CriarTag_ReinfEvtComProdIdeEvento_V1 uses Convert.ToUInt32.
            ideEvento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso.ToString();

            return ideEvento;
        }

        /// <summary>
        /// infoComProd holds a single establishment block, built from the entity's establishment
        /// fields.
        /// </summary>
        private Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProd CriarTag_ReinfEvtComProdInfoComProd(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProd infoComProd = new Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProd();
            infoComProd.ideEstab = CriarTag_ReinfEvtComProdInfoComProdIdeEstab(reinf);

            return infoComProd;
        }

        /// <summary>
        /// Every amount goes through FormatHelper.ValorDecimalToString with 2 decimal places, so
        /// all monetary tags share one formatting rule.
        /// </summary>
        private Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstab CriarTag_ReinfEvtComProdInfoComProdIdeEstab(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstab ideEstab = new Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstab();
            ideEstab.tpInscEstab = ConversorHelper.Byte(reinf.evtComercializacaoProdutorRural.tipoInscricaoEstabelecimento);
            ideEstab.nrInscEstab = reinf.evtComercializacaoProdutorRural.nrInscricaoEstabelecimento.ToString();
            ideEstab.vlrRecBrutaTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorReceitaBrutaTotal, 2);
            ideEstab.vlrCPApur = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciaria, 2);
            ideEstab.vlrRatApur = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaGilRat, 2);
            ideEstab.vlrSenarApur = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaSenar, 2);
            ideEstab.vlrCPSuspTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaSuspensa, 2);
            ideEstab.vlrRatSuspTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaGilRatSuspensa, 2);
            ideEstab.vlrSenarSuspTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaSenarSuspensa, 2);
            // The per-type breakdown comes from listComercializacaoTipos. It is built
            // independently of vlrRecBrutaTotal, and no sum is checked here.
            ideEstab.tipoCom = CriarTag_ReinfEvtComProdInfoComProdIdeEstabTipoCom(reinf);

            return ideEstab;
        }

        /// <summary>
        /// Produces one tipoCom entry per list item, in list order. An empty list yields an empty
        /// array, and a null list throws a NullReferenceException at the foreach.
        /// </summary>
        private Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom[] CriarTag_ReinfEvtComProdInfoComProdIdeEstabTipoCom(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            List<Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom> TipoCom = new List<Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom>();
            Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom TipoComercializacao = new Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom();

            foreach (ComercializacaoProdutorRuralTipos item in reinf.evtComercializacaoProdutorRural.listComercializacaoTipos)
            {
                TipoComercializacao = new Schemas.v2_01_02.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom();
                TipoComercializacao.indCom = ConversorHelper.Byte(item.indicativoComercializacao);
                TipoComercializacao.vlrRecBruta = FormatHelper.ValorDecimalToString(item.valorReceitaBruta, 2);
                TipoCom.Add(TipoComercializacao);
            }
            return TipoCom.ToArray();
        }

        /// <summary>
        /// Reads one protocol-query response, writes Motivo and, for each totalizer event found,
        /// the entity's ID and retEventos. It returns cdResposta, which
        /// ConsultarProcessamentoProtocolo uses to decide whether to poll again.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Jalritor.EFDReinf.Entidade.Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            // An empty response throws before deserialization is attempted.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            string erro = "";
            string alerta = "";

            Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
            // Deserializes into the v2 asynchronous-return schema; status and retornoEventos are
            // read from it below.
            Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf arquivoRetorno = XmlHelper.Deserialize<Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);
            Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono retLote = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
            retLote = arquivoRetorno.retornoLoteEventosAssincrono;
            Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus statusRetorno = new Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();
            statusRetorno = retLote.status;
            #region
            // Stays empty on the 2/3 path. It is filled only in the else branch, so Motivo carries
            // the "Erro: code-desc" prefix only for status 1.
            string motivo = string.Empty;

            //Se a consulta ok ou não foi processada
            if (ConversorHelper.Int(statusRetorno.cdResposta).ToString().Equals("2") || ConversorHelper.Int(statusRetorno.cdResposta).ToString().Equals("3"))
            {
                // Reached when cdResposta is 2 or 3. If retornoEventos is missing, Motivo ends up
                // empty, which has no "SUCESSO" and routes the response to the error folder.
                if (arquivoRetorno.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos retEventos = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    retEventos = retLote.retornoEventos;

                    //Se a quantidade da lista de eventos que vieram no XML for maior que 0
                    if (retEventos.evento.Count() > 0)
                    {
                        // Each event is examined separately. ID, retEventos and alerta are
                        // assigned rather than accumulated, so with several events the last one
                        // processed wins for those, while erro keeps growing.
                        foreach (Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento item in retEventos.evento)
                        {
                            // The event's return element is loaded into its own document so that
                            // the tag search below sees only this event. Events without an
                            // evtTotal tag are skipped silently.
                            XmlElement xmlElemento = item.retornoEvento;
                            XmlDocument docretEvento = new XmlDocument();
                            docretEvento.LoadXml(xmlElemento.OuterXml);

                            //Carrega o XML de retorno e pesquisa pela tag evtTotal
                            if (docretEvento.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                // Deserializes the totalizer; its ideStatus.cdRetorno selects one
                                // of the three branches below, and any other code leaves the
                                // entity untouched.
                                Schemas.v2_01_02.retornoTotalizadorEvento.Reinf retEvento = XmlHelper.Deserialize<Schemas.v2_01_02.retornoTotalizadorEvento.Reinf>(docretEvento);
                                Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal evento = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal();
                                evento = retEvento.evtTotal;
                                Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno ideRecRetorno = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = evento.ideRecRetorno;
                                Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus idestatus = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus();
                                idestatus = ideRecRetorno.ideStatus;

                                //Se o status for igual a 1, houve erro na importacao do evento
                                if (idestatus.cdRetorno == 1)
                                {
                                    //Recupera as lista de ocorrencias retornadas
                                    List<Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs> regOcorrs = new List<Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                    // Enumerable.ToList throws an ArgumentNullException if
                                    // regOcorrs is null.
                                    regOcorrs = idestatus.regOcorrs.ToList();

                                    string MsgErrosRegistro = "";

                                    foreach (Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs ocorrencia in regOcorrs)
                                    {
                                        //Quebra linha cada Erro
                                        if (!string.IsNullOrEmpty(MsgErrosRegistro))
                                            MsgErrosRegistro += "\n";

                                        // Builds "codResp-dscResp" lines joined by "\n". For
                                        // example, occurrences (10,"a") and (11,"b") give
                                        // "10-a\n11-b", and the error becomes "@Erro:<Id>\n
                                        // 10-a\n11-b".
                                        MsgErrosRegistro += string.Format("{0}-{1}", ocorrencia.codResp, ocorrencia.dscResp);
                                    }

                                    //Caso tenha encontrado mensagem de erro, armazena a chave e a descrição na proprieadde
                                    if (MsgErrosRegistro.Length > 0)
                                        erro += "@Erro:" + item.Id.ToString() + "\n " + MsgErrosRegistro;


                                    // In the error branch, the stored Retornos holds only the
                                    // code, the event type and the two XML fragments, with no
                                    // processing time, hash or receipt.
                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv totalRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    totalRecEv = evento.infoRecEv;

                                    Jalritor.EFDReinf.Entidade.Retornos retorno = new Retornos();
                                    retorno.codRetorno = idestatus.cdRetorno;
                                    retorno.tpEv = totalRecEv.tpEv;
                                    // Searches by the attribute name "Id" (the v1 processor passes
                                    // "id"). The request fragment comes from the batch passed in
                                    // by ConsultarProcessamentoProtocolo.
                                    retorno.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, totalRecEv.idEv, "Id");
                                    retorno.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, totalRecEv.idEv, "Id");
                                    // Overwrites the entity's ID with the idEv reported by the
                                    // server.
                                    reinf.evtComercializacaoProdutorRural.ID = totalRecEv.idEv.ToString();
                                    reinf.evtComercializacaoProdutorRural.retEventos = retorno;

                                }
                                else if (idestatus.cdRetorno == 0)
                                {
                                    // On cdRetorno 0, the receipt number nrRecArqBase is read from
                                    // infoRecEv; the v1 processor reads it from infoTotal.
                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv totalRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    totalRecEv = evento.infoRecEv;

                                    Jalritor.EFDReinf.Entidade.Retornos retorno = new Retornos();
                                    retorno.codRetorno = idestatus.cdRetorno;
                                    retorno.dhProcess = totalRecEv.dhProcess;
                                    retorno.hash = totalRecEv.hash;
                                    retorno.tpEv = totalRecEv.tpEv;
                                    retorno.nrRecArqBase = totalRecEv.nrRecArqBase;
                                    retorno.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, totalRecEv.idEv, "Id");
                                    retorno.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, totalRecEv.idEv, "Id");
                                    reinf.evtComercializacaoProdutorRural.ID = totalRecEv.idEv.ToString();
                                    reinf.evtComercializacaoProdutorRural.retEventos = retorno;

                                    alerta = "@" + idestatus.descRetorno + ": " + totalRecEv.idEv;
                                }
                                else if (idestatus.cdRetorno == 2)
                                {
                                    alerta = idestatus.descRetorno;

                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv totalRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    totalRecEv = evento.infoRecEv;
                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTotal = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = evento.infoTotal;

                                    Jalritor.EFDReinf.Entidade.Retornos retorno = new Retornos();
                                    retorno.codRetorno = idestatus.cdRetorno;
                                    retorno.dhProcess = totalRecEv.dhProcess;
                                    retorno.hash = totalRecEv.hash;
                                    retorno.tpEv = totalRecEv.tpEv;
                                    // For cdRetorno 2, the entry protocol is recorded in place of
                                    // a receipt number.
                                    retorno.nrProtEnt = totalRecEv.nrProtEntr;
                                    retorno.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, totalRecEv.idEv, "Id");
                                    retorno.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, totalRecEv.idEv, "Id");
                                    reinf.evtComercializacaoProdutorRural.ID = totalRecEv.idEv.ToString();
                                    reinf.evtComercializacaoProdutorRural.retEventos = retorno;

                                    // Uses the same "@<descRetorno>: <idEv>" format as the
                                    // cdRetorno 0 branch.
                                    alerta = "@" + idestatus.descRetorno + ": " + totalRecEv.idEv;
                                }
                            }
                        }
                    }
                }
            }
            else //Houve erro na transmissão do pacote.
            {
                //Retorno da consulta
                if (statusRetorno.ocorrencias != null)
                {
                    // When occurrences are present, only the first one's code and description go
                    // into the exception, and the rest are dropped.
                    Schemas.v2_01_02.retornoLoteEventosAssincrono.TOcorrenciasOcorrencia[] retOcorrencias = statusRetorno.ocorrencias;
                    throw new RegraDeNegocioException(string.Format("{0}-{1}", retOcorrencias[0].codigo, retOcorrencias[0].descricao));
                }

                // Built before the status test so that status 1 can return normally carrying
                // "Erro: 1-<descResposta>" as its Motivo prefix.
                motivo = string.Format("Erro: {0}-{1}", statusRetorno.cdResposta, statusRetorno.descResposta);
                // Every code other than 1, 2 or 3 throws, which ends polling through the exception
                // rather than through the return value.
                if (statusRetorno.cdResposta != 1) { throw new RegraDeNegocioException(motivo); }
            }
            #endregion

            // Concatenated in the order motivo, alerta, erro. For example, status 2 with one
            // cdRetorno 1 event gives "" + "" + "@Erro:<Id>\n ...".
            reinf.Motivo = motivo + alerta + erro;
            // Returned raw for the loop's "!= 1" test.
            return statusRetorno.cdResposta;
        }

        /// <summary>
        /// Single round trip: there is no protocol polling, and the send response is processed
        /// directly by ProcessarRetorno_V1.
        /// </summary>
        private void EnviarEvento_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, X509Certificate2 certificado)
        {
            Patch_Arquivos patch_arquivos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // The whole endpoint URL comes from the reinf settings, and Transmitir receives it as
            // a single URL instead of the v2 base/api pair.
            string webService = WebServiceURL.DefineURL(reinf);
            XmlDocument xmldoc = GerarReinf_V1(reinf);

            //Assina XML
            XmlDocument xmlSig = AssinarXML.AssinarXml(xmldoc, "evtComProd", certificado);

            //Prepara XML de envio
            Schemas.v1_05_01.envioLoteEventos.Reinf _reinf = new Schemas.v1_05_01.envioLoteEventos.Reinf();
            // The v1 batch has no contributor block; it carries only the event list, again with
            // exactly one signed event.
            Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos reinfLoteEventos = new Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos();

            IList<Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf> lst = new List<Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf>();
            Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf arquivoReinf = new Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf();
            arquivoReinf.Any = xmlSig.DocumentElement;
            // The v1 entry uses a lowercase id property, and the return processor matches on "id"
            // accordingly.
            arquivoReinf.id = reinf.IdLote.ToString();
            lst.Add(arquivoReinf);

            reinfLoteEventos.evento = lst.ToArray();
            _reinf.loteEventos = reinfLoteEventos;

            XmlDocument xmlReinfEnvio = XmlHelper.Serialize(_reinf, (XmlSerializerNamespaces)null);

            xmlReinfEnvio.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlReinfEnvio));

            //Salva o XML na pasta e salva o caminho dentro da classe reinf - pasta Reinf_Envio
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlReinfEnvio, patch_arquivos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2050_env), reinf);

            //Valida XML de envio
            ValidarXml.ValidarXMLEnvioLoteProdutorRural(xmlReinfEnvio);

            //Realiza o envio do XMl e salva o retorno dentro da pasta Reinf_EnvioRetorno
            Transmissao transmissao = new Transmissao();
            // The same request file name prefix as v2 is used above, so both layouts write to the
            // same name pattern.
            XmlDocument xmlretEnvio = transmissao.Transmitir(xmlReinfEnvio, certificado, webService);

            //Realia a consulta dos dados do XML de retorno
            ProcessarRetorno_V1(reinf, xmlReinfEnvio, xmlretEnvio);

            // Motivo here comes only from ProcessarRetorno_V1 and has no "Erro:" prefix unless
            // EnviarEvento's catch replaces it.
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                //-Salva o retornodentro da pasta Reinf_EnvioRetorno, e salva o caminho dentro da classe reinf
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(xmlretEnvio, patch_arquivos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2050_env_ret));
            }
            else
            {
                //Salva o retorno dentro da pasta Reinf_EnvioRetorno_Erros
                xmlHelper.SalvarXML(xmlretEnvio, patch_arquivos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2050_env_ret));
            }
        }

        /// <summary>
        /// Mirrors GerarReinf against the v1_05_01 schema classes, with the same IdLote side
        /// effect.
        /// </summary>
        private XmlDocument GerarReinf_V1(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v1_05_01.evtInfoProdRural.Reinf _reinf = new Schemas.v1_05_01.evtInfoProdRural.Reinf();
            Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProd evento = new Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProd();

            // The entity ID becomes both the event id and IdLote, exactly as in the v2 builder.
            evento.id = reinf.evtComercializacaoProdutorRural.ID.ToString();
            reinf.IdLote = evento.id.ToString();
            evento.ideContri = CriarTag_ReinfEvtComProdIdeContri_V1(reinf);
            evento.ideEvento = CriarTag_ReinfEvtComProdIdeEvento_V1(reinf);
            evento.infoComProd = CriarTag_ReinfEvtComProdInfoComProd_V1(reinf);

            _reinf.evtComProd = evento;

            XmlDocument xmldoc = XmlHelper.Serialize(_reinf, (XmlSerializerNamespaces)null);

            // A local helper shadows the field, and the namespace-stripping reload matches the v2
            // builder.
            Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
            xmldoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmldoc));

            return xmldoc;
        }

        private Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdIdeContri CriarTag_ReinfEvtComProdIdeContri_V1(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdIdeContri ideContri = new Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdIdeContri();
            // Copies the contributor inscription type and number into the v1 ideContri, in the
            // same way as the v2 builder.
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao.ToString();

            return ideContri;
        }

        private Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdIdeEvento CriarTag_ReinfEvtComProdIdeEvento_V1(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdIdeEvento ideEvento = new Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdIdeEvento();

            ideEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            // As in the v2 builder, nrRecibo is set only for a rectification.
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
                ideEvento.nrRecibo = reinf.evtComercializacaoProdutorRural.Evento_numeroRecibo;
            ideEvento.perApur = reinf.Evento_periodoApuracao;
            // Converted with Convert.ToUInt32 instead of ConversorHelper.Byte, so this field takes
            // a uint.
            ideEvento.tpAmb = Convert.ToUInt32(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso.ToString();

            return ideEvento;
        }

        private Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProd CriarTag_ReinfEvtComProdInfoComProd_V1(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProd infoComProd = new Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProd();
            // A single establishment block, built from the same entity fields as in v2.
            infoComProd.ideEstab = CriarTag_ReinfEvtComProdInfoComProdIdeEstab_V1(reinf);

            return infoComProd;
        }

        private Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstab CriarTag_ReinfEvtComProdInfoComProdIdeEstab_V1(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstab ideEstab = new Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstab();
            // Same field mapping and 2-decimal formatting as
            // CriarTag_ReinfEvtComProdInfoComProdIdeEstab.
            ideEstab.tpInscEstab = ConversorHelper.Byte(reinf.evtComercializacaoProdutorRural.tipoInscricaoEstabelecimento);
            ideEstab.nrInscEstab = reinf.evtComercializacaoProdutorRural.nrInscricaoEstabelecimento.ToString();
            ideEstab.vlrRecBrutaTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorReceitaBrutaTotal, 2);
            ideEstab.vlrCPApur = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciaria, 2);
            ideEstab.vlrRatApur = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaGilRat, 2);
            ideEstab.vlrSenarApur = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaSenar, 2);
            ideEstab.vlrCPSuspTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaSuspensa, 2);
            ideEstab.vlrRatSuspTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaGilRatSuspensa, 2);
            ideEstab.vlrSenarSuspTotal = FormatHelper.ValorDecimalToString(reinf.evtComercializacaoProdutorRural.valorContribuicaoPrevidenciariaSenarSuspensa, 2);
            ideEstab.tipoCom = CriarTag_ReinfEvtComProdInfoComProdIdeEstabTipoCom_V1(reinf);

            return ideEstab;
        }

        /// <summary>
        /// One entry per listComercializacaoTipos item. A new instance per iteration keeps the
        /// array entries distinct.
        /// </summary>
        private Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom[] CriarTag_ReinfEvtComProdInfoComProdIdeEstabTipoCom_V1(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            List<Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom> TipoCom = new List<Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom>();
            Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom TipoComercializacao = new Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom();

            foreach (ComercializacaoProdutorRuralTipos item in reinf.evtComercializacaoProdutorRural.listComercializacaoTipos)
            {
                TipoComercializacao = new Schemas.v1_05_01.evtInfoProdRural.ReinfEvtComProdInfoComProdIdeEstabTipoCom();
                TipoComercializacao.indCom = ConversorHelper.Byte(item.indicativoComercializacao);
                TipoComercializacao.vlrRecBruta = FormatHelper.ValorDecimalToString(item.valorReceitaBruta, 2);
                TipoCom.Add(TipoComercializacao);
            }
            return TipoCom.ToArray();
        }

        /// <summary>
        /// Takes reinf by value, but the entity is a reference type, so the changes are visible to
        /// EnviarEvento_V1. It returns nothing because no polling depends on the status.
        /// </summary>
        private void ProcessarRetorno_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string erro = "";
            string alerta = "";

            // Unlike the v2 processor, the message has no "Erro:" prefix of its own;
            // EnviarEvento's catch adds it.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException("Arquivo de retorno está vazio!");
            }

            Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
            Schemas.v1_05_01.retornoLoteEventos.Reinf arquivoRetorno = XmlHelper.Deserialize<Schemas.v1_05_01.retornoLoteEventos.Reinf>(xmlRetorno);
            Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos retLote = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos();
            retLote = arquivoRetorno.retornoLoteEventos;
            Schemas.v1_05_01.retornoLoteEventos.TStatus statusRetorno = new Schemas.v1_05_01.retornoLoteEventos.TStatus();
            statusRetorno = retLote.status;

            #region
            // The status is compared as the string "0", so any other value, including a padded "
            // 0", throws with descRetorno.
            if (statusRetorno.cdStatus == "0")
            {
                Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos retEventos = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos();
                retEventos = retLote.retornoEventos;
                IList<Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf> lstEvento = new List<Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf>();

                if (retEventos.evento.Count() > 0)
                {
                    lstEvento = retEventos.evento.ToList();

                    if (lstEvento.Count > 0)
                    {
                        foreach (Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf item in lstEvento)
                        {
                            // The event's return element comes from Any and is reloaded into its
                            // own document, so the evtTotal search covers only this event.
                            XmlElement xmlElemento = item.Any;
                            XmlDocument docretEvento = new XmlDocument();
                            docretEvento.LoadXml(xmlElemento.OuterXml);

                            if (docretEvento.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                Schemas.v1_05_01.retornoTotalizadorEvento.Reinf retEvento = XmlHelper.Deserialize<Schemas.v1_05_01.retornoTotalizadorEvento.Reinf>(docretEvento);
                                Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal evento = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal();
                                evento = retEvento.evtTotal;
                                Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno ideRecRetorno = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = evento.ideRecRetorno;
                                Schemas.v1_05_01.retornoTotalizadorEvento.TStatus idestatus = new Schemas.v1_05_01.retornoTotalizadorEvento.TStatus();
                                idestatus = ideRecRetorno.ideStatus;

                                if (idestatus.cdRetorno == 1) //Indica que existem erros na estrutura do arquivo.
                                {
                                    //Recupera as lista de ocorrencias retornadas
                                    List<Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias> regOcorrs = new List<Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    // A null regOcorrs makes ToList throw an
                                    // ArgumentNullException.
                                    regOcorrs = idestatus.regOcorrs.ToList();

                                    string msgErrosRegistro = "";

                                    foreach (Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias ocorrencia in regOcorrs)
                                    {
                                        //Quebra linha cada Erro
                                        if (!string.IsNullOrEmpty(msgErrosRegistro))
                                            msgErrosRegistro += "\n";

                                        // Same "codResp-dscResp" joining as v2, but the error
                                        // header written below is "@Erro: " with a space.
                                        msgErrosRegistro += string.Format("{0}-{1}", ocorrencia.codResp, ocorrencia.dscResp);
                                    }

                                    //Caso tenha encontrado mensagem de erro, armazena a chave e a descrição na proprieadde
                                    if (msgErrosRegistro.Length > 0)
                                        erro += "@Erro: " + item.id.ToString() + "\n " + msgErrosRegistro;


                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv totalRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    totalRecEv = evento.infoRecEv;

                                    Jalritor.EFDReinf.Entidade.Retornos retorno = new Retornos();
                                    retorno.codRetorno = idestatus.cdRetorno;
                                    retorno.tpEv = totalRecEv.tpEv;
                                    // Searches for the event fragment by the lowercase attribute
                                    // name "id".
                                    retorno.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, totalRecEv.idEv, "id");
                                    retorno.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, totalRecEv.idEv, "id");
                                    // As in v2, ID and retEventos are overwritten per event, so
                                    // the last evtTotal processed wins.
                                    reinf.evtComercializacaoProdutorRural.ID = totalRecEv.idEv.ToString();
                                    reinf.evtComercializacaoProdutorRural.retEventos = retorno;

                                }
                                else if (idestatus.cdRetorno == 0) //Indica que o registro foi processado com sucesso.
                                {
                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv totalRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    totalRecEv = evento.infoRecEv;

                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = evento.infoTotal;

                                    Jalritor.EFDReinf.Entidade.Retornos retorno = new Retornos();
                                    retorno.codRetorno = idestatus.cdRetorno;
                                    retorno.dhProcess = totalRecEv.dhProcess;
                                    retorno.hash = totalRecEv.hash;
                                    retorno.tpEv = totalRecEv.tpEv;
                                    // The receipt number comes from infoTotal here, whereas the v2
                                    // processor reads it from infoRecEv.
                                    retorno.nrRecArqBase = infoTotal.nrRecArqBase;
                                    retorno.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, totalRecEv.idEv, "id");
                                    retorno.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, totalRecEv.idEv, "id");
                                    reinf.evtComercializacaoProdutorRural.ID = totalRecEv.idEv.ToString();
                                    reinf.evtComercializacaoProdutorRural.retEventos = retorno;

                                    alerta = idestatus.descRetorno;
                                }
                                else if (idestatus.cdRetorno == 2) //Indica que o registro ainda não foi totalmente processado.
                                {
                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv totalRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    totalRecEv = evento.infoRecEv;

                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    infoTotal = evento.infoTotal;

                                    Jalritor.EFDReinf.Entidade.Retornos retorno = new Retornos();
                                    retorno.codRetorno = idestatus.cdRetorno;
                                    retorno.dhProcess = totalRecEv.dhProcess;
                                    retorno.hash = totalRecEv.hash;
                                    retorno.tpEv = totalRecEv.tpEv;
                                    // Status 2 records the entry protocol instead of a receipt,
                                    // matching the v2 processor.
                                    retorno.nrProtEnt = totalRecEv.nrProtEntr;
                                    retorno.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, totalRecEv.idEv, "id");
                                    retorno.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, totalRecEv.idEv, "id");
                                    reinf.evtComercializacaoProdutorRural.ID = totalRecEv.idEv.ToString();
                                    reinf.evtComercializacaoProdutorRural.retEventos = retorno;

                                    // Overwrites alerta rather than appending to it, so only the
                                    // last event's description survives.
                                    alerta = idestatus.descRetorno;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Any status other than "0" throws with the server's description, and EnviarEvento
                // turns that into "Erro:<descRetorno>".
                throw new RegraDeNegocioException(statusRetorno.descRetorno);
            }
            #endregion

            // Only alerta + erro, with no status prefix. For example, one cdRetorno 1 event with
            // occurrence (10,"a") gives "@Erro: <id>\n 10-a".
            reinf.Motivo = alerta + erro;
        }
    }
}
