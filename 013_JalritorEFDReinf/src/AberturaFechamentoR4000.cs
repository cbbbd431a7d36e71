/*
 * Builds one evtFech event from a Reinf entity, signs it, sends it in a single-item asynchronous
 * batch, then polls for the processing result and records it on that same entity. EnviarEvento
 * drives the flow. GerarReinf assembles the event from the four CriarTag helpers and also sets
 * IdLote, which later names the batch item and the saved files. The batch is saved, validated and
 * transmitted, and its return is processed. When that return carries a protocol,
 * ConsultarProcessamentoProtocolo polls up to three times through
 * ProcessarRetornoConsultaLoteProtocolo, which writes ID, retEventos and Motivo back through the
 * shared ref entity. A RegraDeNegocioException raised inside the try ends as an "Erro:" Motivo
 * instead of reaching the caller.
 */
using Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono;
using Jalritor.EFDReinf.Schemas.v2_01_02.evtAberturaFechamento4000;
using Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono;
using Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta;
using Jalritor.EFDReinf.UtilReinf;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.EFDReinf.Entidade;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Holds no fields, so each call works only on the Reinf entity and certificate passed to it.
    /// </summary>
    public class AberturaFechamentoR4000
    {
        public AberturaFechamentoR4000()
        {
        }

        /// <summary>
        /// Returns the entity it receives, with IdLote, XmlEnvio and Motivo set and, when the
        /// service answers, XmlRetEnvio and the evtAberturaFechamento4000 results filled in. Only
        /// RegraDeNegocioException is turned into a Motivo; any other exception reaches the caller.
        /// </summary>
        public Entidade.Reinf EnviarEvento(Entidade.Reinf reinf, X509Certificate2 certificado)
        {
         

            #region VALIDA CERTIFICADO
            // This check runs before the try block and throws a plain Exception, so an expired
            // certificate always reaches the caller instead of ending up in Motivo.
            if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
            {
                Exception e = new Exception(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
                throw e;
            }
            #endregion

            #region TRANSMISśO

            try
            {
                Jalritor.EFDReinf.UtilReinf.XmlHelper MetodosXml = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
                Patch_Arquivos Patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
                // The base URL depends on the environment code, the same value that GerarReinf
                // writes into tpAmb.
                string uriAmbiente = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
                string uriEnvio = WebServiceURL.RetornaApiURLRecepcaoAssincrono();
                
                        
                //ENVIO DO XML
                #region ATRIBUIÇÕES
                //XML DE ENVIO VINDO DO AUXILIAR
                var xml = GerarReinf(reinf);

                //ASSINA EVENTO PARA ENVIO 
                XmlDocument xmlAssinado = AssinarXML.AssinarXml(xml, "evtFech", certificado);

                // The outer batch uses the envioLoteEventosAssincrono schema, which is separate
                // from the evtAberturaFechamento4000 schema used for the event itself.
                Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf reinfEnvio = new Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf();

                TIdeContribuinte contribuinte = new TIdeContribuinte();
                contribuinte.nrInsc = reinf.Contribuinte_nrInscricao;
                contribuinte.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);

                ReinfEnvioLoteEventos envioLote = new ReinfEnvioLoteEventos();
                envioLote.ideContribuinte = contribuinte;


                ReinfEnvioLoteEventosEventos eventosEnvio = new ReinfEnvioLoteEventosEventos();
                IList<TArquivoReinf> listaEventos = new List<TArquivoReinf>();
                TArquivoReinf itemLista = new TArquivoReinf();

                // The signed event's root element becomes the Any content of the one batch item,
                // so each call sends exactly one event.
                itemLista.Any = xmlAssinado.DocumentElement;
                // GerarReinf copied the event ID into IdLote a few lines above. The batch item Id,
                // the event Id and the saved file names therefore share one value, and GerarReinf
                // must run before this line.
                itemLista.Id = reinf.IdLote.ToString();
                listaEventos.Add(itemLista);

                eventosEnvio.evento = listaEventos.ToArray();
                envioLote.eventos = eventosEnvio;
                reinfEnvio.envioLoteEventos = envioLote;

                XmlDocument documento = Evvavex.Serialization.Xml.XmlHelper.Serialize(reinfEnvio, null);
                // The namespace-stripped text replaces the serialized content, the same step
                // GerarReinf applies to the event.
                documento.LoadXml(MetodosXml.RemoverNameSpaceXML(documento));

                // The batch is written under Reinf_Envio before XSD validation and transmission,
                // and whatever SalvarXML returns is kept in XmlEnvio.
                reinf.XmlEnvio = MetodosXml.SalvarXML(documento, Patch.Reinf_Envio, MetodosXml.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4099_env), reinf);
                #endregion

                //VALIAÇÃO DO XML DO EVENTO DE ABERTURA E FECHAMENTO NO XSD
                Jalritor.EFDReinf.UtilReinf.ValidarXml.ValidarXMLEnvioLoteFechamento(documento);

               
                        //ENVIA
                        Jalritor.EFDReinf.UtilReinf.Transmissao transmissao = new Jalritor.EFDReinf.UtilReinf.Transmissao();
                        // The same response is parsed for the protocol and later saved as the
                        // send-return file.
                        XmlDocument xmlEnvio = transmissao.Transmitir(documento, certificado, uriAmbiente, uriEnvio);
                        
                        // PROCESSA RETORNO DO ENVIO 
                        ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, xmlEnvio);

                        // Without a protocol no polling happens, and Motivo keeps whatever the
                        // send-return processing set.
                        if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
                        {
                            //CONSULTA PROTOCOLO PARA ENVIO 
                            ConsultarProcessamentoProtocolo(ref reinf, certificado, documento);
                        }

                        //SALVA ARQUIVO DE RETORNO DO ENVIO
                        if (reinf.Motivo.ToString().Contains("SUCESSO") || reinf.Motivo.ToString().Contains("EM PROCESSAMENTO"))
                        {
                            // This is reached only when nothing in the try threw. Motivo is the
                            // text left by the send return or, after polling, by the last poll;
                            // only this success branch records the saved path in XmlRetEnvio.
                            string caminhoRetorno = Patch.Reinf_EnvioRetorno;
                            reinf.XmlRetEnvio = MetodosXml.SalvarXML(xmlEnvio, caminhoRetorno, MetodosXml.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4099_env_ret), null);
                        }
                        else
                        {
                            // Any other Motivo goes to the error folder and leaves XmlRetEnvio
                            // unchanged. That includes the empty text a poll leaves when no event
                            // comes back.
                            string caminhoRetorno = Patch.Reinf_EnvioRetornoErros;
                            MetodosXml.SalvarXML(xmlEnvio, caminhoRetorno, MetodosXml.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4099_env_ret), null);
                        }
                   
               
            }
            catch (RegraDeNegocioException erro)
            {
                #region MENSAGEM DE ERRO
                // This overwrites any earlier Motivo, and the send-return file is not saved
                // because the throw skipped the saving step.
                reinf.Motivo = "Erro:" + erro.Message;
                #endregion
            }
            #endregion
          
            return reinf;
        }

        #region ENVIO REINF
        /// <summary>
        /// Serializes the evtFech event into a namespace-free document ready for signing. As a side
        /// effect it sets reinf.IdLote, which EnviarEvento relies on for the batch item Id and the
        /// file names.
        /// </summary>
        private XmlDocument GerarReinf(Entidade.Reinf reinf)
        {

            Schemas.v2_01_02.evtAberturaFechamento4000.Reinf reinfEnvio = new Schemas.v2_01_02.evtAberturaFechamento4000.Reinf();
            ReinfEvtFech evtFechamento = new ReinfEvtFech();

            // The event ID is taken as given; nothing here generates or checks it.
            evtFechamento.id = reinf.evtAberturaFechamento4000.ID;
            reinf.IdLote = evtFechamento.id;
            evtFechamento.ideEvento = CriarTag_ReinfEvtFechIdeEvento(reinf);
            evtFechamento.ideContri = CriarTag_ReinfEvtFechIdeContri(reinf);
            evtFechamento.ideRespInf = CriarTag_ReinfEvtFechIdeRespInf(reinf);
            evtFechamento.infoFech = CriarTag_ReinfEvtFechInfoFech(reinf);

            reinfEnvio.evtFech = evtFechamento;

            XmlDocument documento = Evvavex.Serialization.Xml.XmlHelper.Serialize(reinfEnvio, null);
            XmlHelper metodosXml = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
            documento.LoadXml(metodosXml.RemoverNameSpaceXML(documento));
            return documento;
        }

        private ReinfEvtFechIdeEvento CriarTag_ReinfEvtFechIdeEvento(Entidade.Reinf reinf)
        {
            ReinfEvtFechIdeEvento tagIdeEvento = new ReinfEvtFechIdeEvento();

            // The period is copied as text with no format check.
            tagIdeEvento.perApur = reinf.Evento_periodoApuracao;
            tagIdeEvento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
            tagIdeEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            // verProc uses ToString, so it accepts whatever type Evento_versaoProcesso has.
            tagIdeEvento.verProc = reinf.Evento_versaoProcesso.ToString();
            return tagIdeEvento;
        }

        private ReinfEvtFechIdeContri CriarTag_ReinfEvtFechIdeContri(Entidade.Reinf reinf)
        {

            ReinfEvtFechIdeContri tagIdeContrib = new ReinfEvtFechIdeContri();

            tagIdeContrib.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            tagIdeContrib.nrInsc = reinf.Contribuinte_nrInscricao;

            return tagIdeContrib;

        }


        private ReinfEvtFechIdeRespInf CriarTag_ReinfEvtFechIdeRespInf(Entidade.Reinf reinf)
        {

            ReinfEvtFechIdeRespInf ideRespInf = new ReinfEvtFechIdeRespInf();

            ideRespInf.nmResp = reinf.evtAberturaFechamento4000.Responsavel_Nome;
            ideRespInf.cpfResp = reinf.evtAberturaFechamento4000.Responsavel_CPF;
            // Only spaces are removed; for example "11 3333 4444" becomes "1133334444", and any
            // other separators pass through unchanged.
            ideRespInf.telefone = reinf.evtAberturaFechamento4000.Responsavel_Telefone.Replace(" ", "");
            ideRespInf.email = reinf.evtAberturaFechamento4000.Responsavel_Email;

            return ideRespInf;
        }

        private ReinfEvtFechInfoFech CriarTag_ReinfEvtFechInfoFech(Entidade.Reinf reinf)
        {
            ReinfEvtFechInfoFech infoFech = new ReinfEvtFechInfoFech();
            // The cast to object selects the object-taking conversion of Indicativo.
            infoFech.fechRet = ConversorHelper.Byte((object)reinf.evtAberturaFechamento4000.Indicativo);

            return infoFech;
        }


        #endregion

        #region CONSULTA REINF
        /// <summary>
        /// Polls the query endpoint for reinf.ProtocoloEnvioLote up to three times, waiting 3
        /// seconds before each attempt, so at most about 9 seconds are spent sleeping. Results are
        /// written into reinf; a RegraDeNegocioException from processing ends the loop and
        /// propagates. xmlEnvio is the sent batch, from which each event's sent XML is taken.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Entidade.Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            string uriAmbiente = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            string uriConsulta = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            int qtdRetorno = 1;

            // Trace: responses 1, 1, 1 give three queries, and Motivo comes from the third. A
            // first response of 2 stops after a single query.
            while (qtdRetorno <= 3)
            {
                // The wait blocks the calling thread.
                Thread.Sleep(3000);

                Jalritor.EFDReinf.UtilReinf.Transmissao transmissao = new Jalritor.EFDReinf.UtilReinf.Transmissao();
                XmlDocument xmlRetorno = transmissao.ConsultarProtocoloLote(certificado, uriAmbiente, uriConsulta);

                int resposta = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, xmlRetorno);

                // Only cdResposta 1 asks for another attempt; any other value that did not throw
                // ends polling.
                if (resposta != 1)
                {
                    break;
                }

                qtdRetorno++;
            }
        }

        /// <summary>
        /// Deserializes a lot query response, copies each event's outcome onto
        /// reinf.evtAberturaFechamento4000 and sets Motivo. It returns the lot's cdResposta so the
        /// caller can decide whether to poll again. It throws RegraDeNegocioException on an empty
        /// response and on lot statuses other than 2 or 3, except status 1 without occurrences.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Entidade.Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            string retornoMensagem = "";
            string retornoMensagemErro = "";
            XmlHelper xmlHelper = new Jalritor.EFDReinf.UtilReinf.XmlHelper();

            Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf retorno = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);

            Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono retAssincrono = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();

            retAssincrono = retorno.retornoLoteEventosAssincrono;

            TStatus statusRetorno = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();
            statusRetorno = retAssincrono.status;

            // The int-to-text round trip only tests whether cdResposta is 2 or 3, the statuses
            // that carry per-event results.
            if (ConversorHelper.Int(statusRetorno.cdResposta).ToString().Equals("2") || ConversorHelper.Int(statusRetorno.cdResposta).ToString().Equals("3"))
            {
                // With no retornoEventos or an empty evento array, both messages stay empty and
                // Motivo becomes an empty string.
                if (retorno.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    ReinfRetornoLoteEventosAssincronoRetornoEventos retornoEventos = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    retornoEventos = retAssincrono.retornoEventos;

                    if (retornoEventos.evento.Count() > 0)
                    {
                        ReinfRetornoLoteEventosAssincronoRetornoEventosEvento[] eventos = retornoEventos.evento;

                        foreach (ReinfRetornoLoteEventosAssincronoRetornoEventosEvento evento in eventos)
                        {
                            #region ATRIBUIÇÕES
                            // Each event's return element is reloaded as its own document so it
                            // can be deserialized with the consultation schema.
                            XmlElement doc = evento.retornoEvento;

                            XmlDocument documento = new XmlDocument();
                            documento.LoadXml(doc.OuterXml);
                            #endregion
                            // Events whose return has no evtRetCons element are skipped without
                            // touching reinf.
                            if (documento.GetElementsByTagName("evtRetCons").Count > 0)
                            {
                                #region ATRIBUIÇÕES
                                Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta.Reinf retFechamento = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta.Reinf>(documento);

                                ReinfEvtRetCons ideRetorno = new Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta.ReinfEvtRetCons();
                                ideRetorno = retFechamento.evtRetCons;

                                ReinfEvtRetConsIdeRecRetorno ideRecRetorno = new Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta.ReinfEvtRetConsIdeRecRetorno();
                                ideRecRetorno = ideRetorno.ideRecRetorno;

                                ReinfEvtRetConsIdeRecRetornoIdeStatus ideStatus = new Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta.ReinfEvtRetConsIdeRecRetornoIdeStatus();
                                ideStatus = ideRecRetorno.ideStatus;

                                ReinfEvtRetConsInfoRecEv infoRecEv = new Schemas.v2_01_02.retornoTotalizadorEventoR4Consulta.ReinfEvtRetConsInfoRecEv();
                                infoRecEv = ideRetorno.infoRecEv;
                                #endregion
                                // Only cdRetorno 0, 1 and 2 are handled, and any other value
                                // leaves reinf and the messages unchanged. Each handled event
                                // overwrites ID and retEventos, so with several events the last
                                // handled one wins.
                                if (ideStatus.cdRetorno == 0)
                                {
                                    Entidade.Retornos retornos = new Entidade.Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    // nrRecArqBase is copied only when present; otherwise it stays
                                    // unset on the new Retornos.
                                    if (infoRecEv.nrRecArqBase != null)
                                    {
                                        retornos.nrRecArqBase = infoRecEv.nrRecArqBase;
                                    }
                                    // PegarXML receives this event's idEv and the attribute name
                                    // Id, once for the sent batch and once for the raw query
                                    // response.
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");
                                    reinf.evtAberturaFechamento4000.ID = infoRecEv.idEv.ToString();
                                    reinf.evtAberturaFechamento4000.retEventos = retornos;

                                    // retornoMensagem is overwritten, not appended, so with several
                                    // events only the last success message is kept. retornoMensagemErro
                                    // accumulates across events.
                                    retornoMensagem = "@" + ideStatus.descRetorno + ": " + infoRecEv.idEv.ToString();
                                }
                                else if (ideStatus.cdRetorno == 1)
                                {
                                    // The event's occurrences become codResp-dscResp lines. For
                                    // example, (A, x) and (B, y) give "A-x\nB-y", which is
                                    // appended as "@Erro:" + evento.Id + "\n " + that text.
                                    List<ReinfEvtRetConsIdeRecRetornoIdeStatusRegOcorrs> ocorrenciasRetorno = new List<ReinfEvtRetConsIdeRecRetornoIdeStatusRegOcorrs>();
                                    ocorrenciasRetorno = ideStatus.regOcorrs.ToList();
                                    string contagem = "";
                                    foreach (ReinfEvtRetConsIdeRecRetornoIdeStatusRegOcorrs ocorrencia in ocorrenciasRetorno)
                                    {
                                        if (!String.IsNullOrEmpty(contagem)) { contagem += "\n"; }
                                        contagem += string.Format("{0}-{1}", ocorrencia.codResp, ocorrencia.dscResp);
                                    }

                                    if (contagem.Length > 0)
                                        retornoMensagemErro += "@Erro:" + evento.Id.ToString() + "\n " + contagem;

                                    // Unlike codes 0 and 2, no processing time or hash is recorded
                                    // for this event.
                                    Entidade.Retornos retornos = new Entidade.Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.tpEv = infoRecEv.tpEv;

                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");
                                    reinf.evtAberturaFechamento4000.ID = infoRecEv.idEv.ToString();
                                    reinf.evtAberturaFechamento4000.retEventos = retornos;
                                }
                                else if (ideStatus.cdRetorno == 2)
                                {
                                    // Code 2 stores the same fields as code 0 except nrRecArqBase.
                                    Entidade.Retornos retornos = new Entidade.Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.dhProcess = infoRecEv.dhProcess;
                                    retornos.hash = infoRecEv.hash;
                                    retornos.tpEv = infoRecEv.tpEv;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, infoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, infoRecEv.idEv, "Id");
                                    reinf.evtAberturaFechamento4000.ID = infoRecEv.idEv.ToString();
                                    reinf.evtAberturaFechamento4000.retEventos = retornos;

                                    retornoMensagem = "@" + ideStatus.descRetorno + ": " + infoRecEv.idEv;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // The occurrence list is checked first and the throw carries only its first entry.
                // A status-1 response that has occurrences therefore still throws, which ends
                // polling.
                if (statusRetorno.ocorrencias != null)
                {
                    TOcorrenciasOcorrencia[] erros = statusRetorno.ocorrencias;
                    throw new RegraDeNegocioException(string.Format("{0}-{1}", erros[0].codigo, erros[0].descricao));
                }
                else
                {
                    // Without occurrences, status 1 returns normally with Motivo set to "Erro: 1-"
                    // plus descResposta, so the caller polls again. Every other status throws this
                    // text.
                    retornoMensagem = string.Format("Erro: {0}-{1}", statusRetorno.cdResposta, statusRetorno.descResposta);

                    if (statusRetorno.cdResposta != 1)
                    {
                        throw new RegraDeNegocioException(retornoMensagem);
                    }

                }
            }

            // Example: one accepted event gives "@" + descRetorno + ": " + idEv, followed by any
            // "@Erro:" blocks from rejected events.
            reinf.Motivo = retornoMensagem + retornoMensagemErro;

            // The raw lot status goes back to ConsultarProcessamentoProtocolo, which retries only
            // on 1.
            return statusRetorno.cdResposta;
        }

        #endregion
    }
}
