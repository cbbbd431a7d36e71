/*
 * Builds, signs and sends a batch of withholding events for individual beneficiaries, then polls
 * for the result and records it on the same Reinf object. EnviarEvento turns each
 * BeneficiarioPessoaFisica into an evtRetPF XML document through GerarReinf and the CriarTag_
 * helpers, signs each one, and wraps them in a single batch envelope. That envelope is saved to
 * disk, validated and transmitted. When the reception response yields a batch protocol,
 * ConsultarProcessamentoProtocolo queries it up to three times.
 * ProcessarRetornoConsultaLoteProtocolo writes per-event receipts or errors back onto the matching
 * beneficiaries and builds reinf.Motivo. Business-rule failures are caught once, in EnviarEvento,
 * and end up as an "Erro:" Motivo instead of an exception.
 */
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.EFDReinf.Entidade;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util.UI.Mensagens.Exception;
using XmlHelper = Jalritor.EFDReinf.UtilReinf.XmlHelper;

using envRetPF = Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono;
using retPF = Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono;
using pagBeneficiarioPF = Jalritor.EFDReinf.Schemas.v2_01_02.evtPagtoBeneficiarioPF4010;
using recEnvio = Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento9005;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Stateless: every method builds its own XmlHelper and Transmissao, so one instance can be
    /// reused across calls; all results travel through the Reinf argument.
    /// </summary>
    public class PagamentoBeneficiarioPessoaFisica
    {
        public PagamentoBeneficiarioPessoaFisica()
        {
        }

        /// <summary>
        /// Returns the same reinf it receives, with XmlEnvio, XmlRetEnvio, ProtocoloEnvioLote,
        /// Motivo and each beneficiary's retEventos filled as far as the run got. Only
        /// RegraDeNegocioException is turned into Motivo; any other exception propagates to the
        /// caller.
        /// </summary>
        public Entidade.Reinf EnviarEvento(Entidade.Reinf reinf, X509Certificate2 certificado)
        {
            // The expiry text from the certificate is parsed back into a date and compared with
            // local now; an expired certificate stops the run before anything is generated or
            // written.
            if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
                throw new RegraDeNegocioException(String.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
            
            // Everything from here runs inside the try, including the protocol polling, so a
            // RegraDeNegocioException thrown while reading the query result also lands in Motivo.
            try
            {
                XmlHelper xmlHelper = new XmlHelper();

                // Patch_Arquivos supplies the folders (Reinf_Envio, Reinf_EnvioRetorno,
                // Reinf_EnvioRetornoErros) used below to save the sent and returned XML, derived
                // from the start date and base save path.
                Patch_Arquivos patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

                // The environment code on reinf selects the base URL; the same conversion is
                // repeated in ConsultarProcessamentoProtocolo so that both calls hit the same
                // environment.
                var urlBase = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
                var urlApi = WebServiceURL.RetornaApiURLRecepcaoAssincrono();

                List<XmlDocument> documentos = new List<XmlDocument>();

                int seqEvto = 0;

                List<BeneficiarioPessoaFisica> documentosReinf = new List<BeneficiarioPessoaFisica>();
                // The list is taken by reference from reinf, so the retEventos later set on its
                // items by the result processing are visible to the caller.
                documentosReinf = reinf.ListaPagamentoBeneficiarioPessoaFisicas;

                foreach (var documentoReinf in documentosReinf)
                {
                    seqEvto += 1;
                    // Events are generated in list order; the first one also sets reinf.IdLote
                    // when it is empty, which then names every file saved for this batch.
                    XmlDocument documento = GerarReinf(reinf, documentoReinf, seqEvto);

                    // Signing targets the evtRetPF element, the same tag that is later looked up
                    // to read the event id for the batch entry.
                    XmlDocument documentoAssinado = AssinarXML.AssinarXml(documento, "evtRetPF", certificado);

                    documentos.Add(documentoAssinado);
                }

                envRetPF.Reinf envioLoteEventos = new envRetPF.Reinf();
                envRetPF.TIdeContribuinte ideContribuinte = new envRetPF.TIdeContribuinte();

                ideContribuinte.nrInsc = reinf.Contribuinte_nrInscricao;
                ideContribuinte.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);

                envRetPF.ReinfEnvioLoteEventos envio = new envRetPF.ReinfEnvioLoteEventos();
                envio.ideContribuinte = ideContribuinte;


                envRetPF.ReinfEnvioLoteEventosEventos eventos = new envRetPF.ReinfEnvioLoteEventosEventos();
                IList<envRetPF.TArquivoReinf> envioReinfs = new List<envRetPF.TArquivoReinf>();

                envRetPF.TArquivoReinf arquivoReinf = new envRetPF.TArquivoReinf();

                foreach (var arquivo in documentos)
                {
                    // A fresh TArquivoReinf per document is required, since reusing one instance
                    // would make every array entry point at the last event.
                    arquivoReinf = new envRetPF.TArquivoReinf();
                    arquivoReinf.Any = arquivo.DocumentElement;

                    // The batch entry Id is read from the id attribute of evtRetPF in the signed
                    // document; a document without that element aborts the whole batch with a
                    // business-rule error.
                    if (arquivo.GetElementsByTagName("evtRetPF").Count > 0)
                        arquivoReinf.Id = xmlHelper.PegarIDXML(arquivo, "id", "evtRetPF");
                    else
                        throw new RegraDeNegocioException("Não encontrado id do XML, quando adicionado ao lote!");

                    envioReinfs.Add(arquivoReinf);
                }

                eventos.evento = envioReinfs.ToArray();
                envio.eventos = eventos;

                envioLoteEventos.envioLoteEventos = envio;

                // The envelope is serialized, then reloaded from the namespace-stripped text on
                // the next step, so the saved, validated and transmitted XML carries no namespace
                // declarations.
                var xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize<envRetPF.Reinf>(envioLoteEventos);
                XmlDocument xmlEnvio = xmlDoc;


                xmlEnvio.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlEnvio));
                // The envelope is written to disk before validation and transmission, so a failed
                // batch still leaves its request file, and its path is kept in reinf.XmlEnvio.
                reinf.XmlEnvio = xmlHelper.SalvarXML(xmlEnvio, patch.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4010_env), reinf);

                // Validation runs before any network call; failing it keeps the batch from being
                // transmitted.
                ValidarXml.ValidarXMLEnvioLoteTomador(xmlEnvio);

                Transmissao transmissao = new Transmissao();

                XmlDocument retorno = transmissao.Transmitir(xmlEnvio, certificado, urlBase, urlApi);

                // The reception response is applied to reinf by reference; the protocol it sets,
                // if any, decides whether the processing result is queried.
                ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, retorno);

                if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
                {
                    // The original envelope is passed along so each event's sent XML can be cut
                    // out of it by id and stored with its result.
                    ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
                }

                // Success is detected by the text "SUCESSO" inside Motivo, which at this point was
                // written by the reception or query processing.
                if (reinf.Motivo.Contains("SUCESSO"))
                {
                    // Only on success is the saved path kept in XmlRetEnvio; otherwise the same
                    // reception response goes to the error folder under the same file name and the
                    // path is discarded.
                    reinf.XmlRetEnvio = xmlHelper.SalvarXML(retorno, patch.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4010_env_ret), null);
                }
                else
                {
                    xmlHelper.SalvarXML(retorno, patch.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4010_env_ret), null);
                }
            }
            catch (RegraDeNegocioException ex)
            {
                reinf.Motivo = "Erro:" + ex.Message;
            }

            return reinf;
        }


        /// <summary>
        /// Polls the batch result with a fixed pattern: wait 3 s, query, process, at most three
        /// rounds, so the longest run is about 9 s of sleeping plus three requests. Polling
        /// continues only while the processed status code is 1; any other code ends the loop at
        /// once. Exceptions from the processing step are not caught here and end the loop too.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Entidade.Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            var urlBase = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            // The query URL embeds the protocol, so it is built once before the loop and reused
            // for every attempt.
            string urlApi = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            int tentativas = 1;

            //Aguardar 3s a primeira tentativa.
            while (tentativas <= 3)
            {
                Thread.Sleep(3000); //Aguarda 3s
                Transmissao transmissao = new Transmissao();

                XmlDocument retornoConsulta = transmissao.ConsultarProtocoloLote(certificado, urlBase, urlApi);

                int codigoRespostaXML = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, retornoConsulta);

                // Example: first query returns 1, second returns 2, so the loop breaks after two
                // attempts with Motivo built from the second response.
                if (codigoRespostaXML != 1)
                {
                    break;
                }

                tentativas += 1;
            }
        }
        
        /// <summary>
        /// Reads one batch query response, updates reinf.Motivo and the matching beneficiaries'
        /// retEventos, and returns the batch cdResposta as an int for the polling loop. Codes 2 and
        /// 3 go through the per-event details; every other code is handled in the else branch,
        /// which throws unless the code is 1 with no occurrences.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Entidade.Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            String motivo = "";
            String motivoComplementar = "";

            // An empty response is rejected before deserialization; the message already starts
            // with "Erro:", and EnviarEvento prefixes it once more.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            var xmlHelper = new XmlHelper();

            retPF.Reinf retorno = Evvavex.Serialization.Xml.XmlHelper.Deserialize<retPF.Reinf>(xmlRetorno);


            retPF.ReinfRetornoLoteEventosAssincrono retornoLoteEventosAssincrono = new retPF.ReinfRetornoLoteEventosAssincrono();
            retornoLoteEventosAssincrono = retorno.retornoLoteEventosAssincrono;

            retPF.TStatus status = new retPF.TStatus();
            status = retornoLoteEventosAssincrono.status;
            string descricao_tpEvento = string.Empty;
            string retPFCodigoBeneficiario = string.Empty;

            // Per-event results are read only for batch codes 2 and 3; the code is normalized
            // through an int conversion before the text comparison.
            if (ConversorHelper.Int(status.cdResposta).ToString().Equals("2") || ConversorHelper.Int(status.cdResposta).ToString().Equals("3"))
            {
                if (retorno.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    var retornoEventos = new retPF.ReinfRetornoLoteEventosAssincronoRetornoEventos();


                    retornoEventos = retornoLoteEventosAssincrono.retornoEventos;

                    if (retornoEventos.evento.Count() > 0)
                    {
                        var eventos = retornoEventos.evento;
                        foreach (var retornoXML in eventos)
                        {
                            var xmlEvento = retornoXML.retornoEvento;
                            XmlDocument documentoRetornoCorreto = new XmlDocument();

                            // Each event's result is reloaded as a standalone document so it can
                            // be deserialized on its own with the 9005 totalizer schema.
                            documentoRetornoCorreto.LoadXml(xmlEvento.OuterXml);

                            // Results whose XML has no evtRet element are ignored silently.
                            if (documentoRetornoCorreto.GetElementsByTagName("evtRet").Count > 0)
                            {
                                var retornoEvento = Evvavex.Serialization.Xml.XmlHelper.Deserialize<recEnvio.Reinf>(documentoRetornoCorreto);

                                var recibo = new recEnvio.ReinfEvtRet();
                                recibo = retornoEvento.evtRet;

                                var recibodados = new recEnvio.ReinfEvtRetIdeRecRetorno();
                                recibodados = recibo.ideRecRetorno;

                                var idestatus = new recEnvio.ReinfEvtRetIdeRecRetornoIdeStatus();
                                idestatus = recibodados.ideStatus;

                                recEnvio.ReinfEvtRetInfoRecEv evtInfoRecEv = new recEnvio.ReinfEvtRetInfoRecEv();

                                evtInfoRecEv = recibo.infoRecEv;

                                // Results are matched to beneficiaries by event id; a result for
                                // an id not in the list is skipped and changes neither Motivo nor
                                // any beneficiary.
                                var beneficiarioPagto = reinf.ListaPagamentoBeneficiarioPessoaFisicas.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));
                                if (beneficiarioPagto == null) continue;

                                // cdRetorno 1 on an event: its occurrences are turned into
                                // "codResp-dscResp-localErroAviso" lines, appended to
                                // motivoComplementar under that result's Id, and a Retornos
                                // without receipt fields is stored.
                                if (idestatus.cdRetorno == 1)
                                {
                                    var negativos = new List<recEnvio.ReinfEvtRetIdeRecRetornoIdeStatusRegOcorrs>();
                                    // regOcorrs is enumerated directly, so an event with code 1 is
                                    // expected to carry an occurrence list.
                                    negativos = idestatus.regOcorrs.ToList();

                                    var erros = "";

                                    foreach (var erro in negativos)
                                    {
                                        if (!string.IsNullOrEmpty(erros)) erros += "\n";

                                        erros += string.Format("{0}-{1}-{2}", erro.codResp, erro.dscResp, erro.localErroAviso);
                                    }

                                    if (erros.Length > 0)
                                        motivoComplementar = motivoComplementar + "@Erro:" + retornoXML.Id.ToString() + "\n " + erros;

                                    if (beneficiarioPagto != null)
                                    {
                                        Retornos retornoevento = new Retornos()
                                        {
                                            codRetorno = idestatus.cdRetorno,
                                            tpEv = evtInfoRecEv.tpEv,
                                            XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id"),
                                            XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id")
                                        };

                                        ((BeneficiarioPessoaFisica)beneficiarioPagto).retEventos = retornoevento;
                                    }
                                }
                                else if (idestatus.cdRetorno == 0)
                                {
                                    if (beneficiarioPagto != null)
                                    {
                                        Retornos retornoevento = new Retornos()
                                        {
                                            codRetorno = idestatus.cdRetorno,
                                            dhProcess = evtInfoRecEv.dhProcess,
                                            hash = evtInfoRecEv.hash,
                                            tpEv = evtInfoRecEv.tpEv,
                                            nrRecArqBase = evtInfoRecEv.nrRecArqBase,
                                            XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id"),
                                            XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id")
                                        };

                                        ((BeneficiarioPessoaFisica)beneficiarioPagto).retEventos = retornoevento;

                                        // motivo is replaced rather than appended, so with several
                                        // accepted events only the last one's "@descRetorno: idEv"
                                        // remains, followed by any accumulated errors.
                                        motivo =  "@" + idestatus.descRetorno + ": " + evtInfoRecEv.idEv;
                                    }
                                }
                                else if (idestatus.cdRetorno == 2)
                                {
                                    // For code 2 the bare description is set first and then
                                    // replaced by the "@desc: idEv" form below, since a
                                    // beneficiary was already found at this point.
                                    motivo = idestatus.descRetorno;

                                    if (beneficiarioPagto != null)
                                    {
                                        Retornos retornoevento = new Retornos()
                                        {
                                            codRetorno = idestatus.cdRetorno,
                                            dhProcess = evtInfoRecEv.dhProcess,
                                            hash = evtInfoRecEv.hash,
                                            tpEv = evtInfoRecEv.tpEv,
                                            XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id"),
                                            XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id")
                                        };

                                        ((BeneficiarioPessoaFisica)beneficiarioPagto).retEventos = retornoevento;

                                        motivo = "@" + idestatus.descRetorno + ": " + evtInfoRecEv.idEv;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Outside codes 2 and 3, any occurrence list aborts with only the first
                // occurrence's code and description in the message.
                if (status.ocorrencias != null)
                {
                    var ocorrencia = status.ocorrencias;
                    string mensagem = String.Format("{0}-{1}", ocorrencia[0].codigo, ocorrencia[0].descricao);
                    throw new RegraDeNegocioException(mensagem);
                }

                motivo = string.Format("Erro: {0}-{1}", ConversorHelper.Int(status.cdResposta), status.descResposta);

                // Code 1 with no occurrences does not throw: Motivo becomes the "Erro: 1-desc"
                // text and 1 is returned so the caller polls again.
                if (ConversorHelper.Int(status.cdResposta) != 1)
                    throw new RegraDeNegocioException(motivo);
            }

            // Errors gathered per event always come after the last success or status text in the
            // final Motivo.
            reinf.Motivo = motivo + motivoComplementar;

            return ConversorHelper.Int(status.cdResposta);
        }

        /// <summary>
        /// Builds one unsigned evtRetPF document: event id from the beneficiary, then the event,
        /// contributor and establishment groups, then serialization and a reload without
        /// namespaces. The sequence number parameter does not reach the generated XML.
        /// </summary>
        private XmlDocument GerarReinf(Entidade.Reinf reinf, BeneficiarioPessoaFisica beneficiarioPessoaFisica, int sequencialEvto)
        {
            pagBeneficiarioPF.Reinf evtFlPgt = new pagBeneficiarioPF.Reinf();
            var evtRetPF = new pagBeneficiarioPF.ReinfEvtRetPF();

            evtRetPF.id = beneficiarioPessoaFisica.ID;
            // Only the first event of a batch with no IdLote sets it; later events keep the value,
            // so the batch files are named after that first event id.
            if (string.IsNullOrEmpty(reinf.IdLote))
                reinf.IdLote = beneficiarioPessoaFisica.ID.ToString();

            evtRetPF.ideEvento = CriarTag_ReinfEvtRetPFIdeEvento(reinf, beneficiarioPessoaFisica);
            evtRetPF.ideContri = CriarTag_ReinfEvtRetPFIdeContri(reinf);
            evtRetPF.ideEstab = CriarTag_ReinfEvtRetPFIdeEstab(reinf, beneficiarioPessoaFisica);

            evtFlPgt.evtRetPF= evtRetPF;

            XmlDocument xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize<pagBeneficiarioPF.Reinf>(evtFlPgt);

            XmlHelper xmlHelper = new XmlHelper();

            xmlDoc.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDoc));

            return xmlDoc;
        }

        /// <summary>
        /// Fills the event header from the batch-level settings on reinf; only the receipt number
        /// comes from the beneficiary.
        /// </summary>
        private pagBeneficiarioPF.ReinfEvtRetPFIdeEvento CriarTag_ReinfEvtRetPFIdeEvento(Entidade.Reinf reinf, BeneficiarioPessoaFisica beneficiarioPF)
        {
            var evento = new pagBeneficiarioPF.ReinfEvtRetPFIdeEvento();
            evento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);

            // The receipt number of the event being corrected is set only when the indicator is
            // Retificacao; original events carry none.
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
                evento.nrRecibo = beneficiarioPF.Evento_numeroRecibo;

            evento.perApur = reinf.Evento_periodoApuracao;
            evento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
            evento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            evento.verProc = reinf.Evento_versaoProcesso;

            return evento;
        }

        /// <summary>
        /// Contributor identification is taken from reinf and is identical for every event in the
        /// batch; the complementary info group is explicitly left null.
        /// </summary>
        private pagBeneficiarioPF.ReinfEvtRetPFIdeContri CriarTag_ReinfEvtRetPFIdeContri(Entidade.Reinf reinf)
        {
            var ideContri = new pagBeneficiarioPF.ReinfEvtRetPFIdeContri();
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.infoComplContri = null;

            return ideContri;
        }

        private pagBeneficiarioPF.ReinfEvtRetPFIdeContriInfoComplContri CriarTag_ReinfEvtRetPFIdeContriInfoComplContri(Entidade.Reinf reinf)
        {
            var ideContrInfoComplContri = new pagBeneficiarioPF.ReinfEvtRetPFIdeContriInfoComplContri();
            ideContrInfoComplContri.natJur = string.Empty;

            return ideContrInfoComplContri;
        }

        /// <summary>
        /// The establishment comes from reinf, so all beneficiaries in one batch are reported under
        /// the same establishment; only ideBenef varies per event.
        /// </summary>
        private pagBeneficiarioPF.ReinfEvtRetPFIdeEstab CriarTag_ReinfEvtRetPFIdeEstab(Entidade.Reinf reinf, BeneficiarioPessoaFisica beneficiario)
        {
            var ideEstablecimento = new pagBeneficiarioPF.ReinfEvtRetPFIdeEstab();
            ideEstablecimento.tpInscEstab = ConversorHelper.Byte(reinf.BeneficiarioPF_tipoInscricaoEstabelecimento);
            ideEstablecimento.nrInscEstab = reinf.BeneficiarioPF_nrInscricaoEstabelecimento;
            ideEstablecimento.ideBenef = CriarTag_ReinfEvtRetPFIdeEstabIdeBenef(beneficiario);

            return ideEstablecimento;
        }

        private pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenef CriarTag_ReinfEvtRetPFIdeEstabIdeBenef(BeneficiarioPessoaFisica beneficiario)
        {
            var ideBenef = new pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenef();
            ideBenef.cpfBenef = beneficiario.CPFBeneficiario;

            // The name is filled only when the CPF is blank; with a CPF present nmBenef stays
            // unset.
            if (string.IsNullOrWhiteSpace(beneficiario.CPFBeneficiario))
            {
                ideBenef.nmBenef = beneficiario.NomeBeneficiario;
            }

            ideBenef.idePgto = CriarTag_ReinfEvtRetPFIdeEstabIdeBenefIdePgto(beneficiario.PagamentosBeneficiarioPessoaFisica).ToArray();

            return ideBenef;
        }

        /// <summary>
        /// Produces one idePgto per payment in input order, each with its nature of income, remarks
        /// and date-grouped infoPgto list; an empty payment list gives an empty array.
        /// </summary>
        private List<pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgto> CriarTag_ReinfEvtRetPFIdeEstabIdeBenefIdePgto(List<BeneficiarioPessoaFisicaPagamentos> pagamentosBeneficiario)
        {
            var idePagamento = new pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgto();

            var idePagamentos = new List<pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgto>();

            foreach (var pagamento in pagamentosBeneficiario)
            {
                idePagamento = new pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgto();
                idePagamento.natRend = pagamento.NaturezaRendimento;
                idePagamento.observ = pagamento.Observacoes;
                idePagamento.infoPgto = CriarTag_ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto(pagamento.PagamentosFatoGerador).ToArray();

                idePagamentos.Add(idePagamento);
            }
            return idePagamentos;
        }

        /// <summary>
        /// Collapses the taxable facts of one payment into one infoPgto per distinct
        /// DataFatoGerador. Gross income is summed over all entries of the date, while taxable
        /// income and IR are summed only over entries whose CodigoNaturezaRendimento equals
        /// "13002".
        /// </summary>
        private List<pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto> CriarTag_ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto(List<BeneficiarioPessoaFisicaPagamentosFatoGerador> fatosGeradores)
        {
            var fatoGeradorPagamento = new pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto();
            var fatosGeradorPagamento = new List<pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto>();

            // GroupBy keeps groups in the order their dates first appear, so infoPgto follows the
            // input order of dates.
            var fatosDistintos = fatosGeradores.GroupBy(f => new { f.DataFatoGerador }).Select(g =>
              new
              {
                  DataFatoGerador = g.Key.DataFatoGerador,
                  ValorRendimentoBruto = g.Sum(x => x.ValorRendimentoBruto),
                  ValorIRRF = g.Sum(x => x.ValorIRRF)
              }).ToList();

            foreach (var fato in fatosDistintos)
            {
                fatoGeradorPagamento = new pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto();
                // The date goes through its string form and back to a DateTime for dtFG.
                fatoGeradorPagamento.dtFG = ConversorHelper.Date(fato.DataFatoGerador.ToString());
                // Example: entries on one date with gross 100 and 50, where only the 50 one has
                // code "13002" and IR 7.5, give a gross of 150, a taxable value of 50 and an IR of
                // 7.5, each formatted with 2 decimals and ',' by FormatHelper.
                fatoGeradorPagamento.vlrRendBruto = FormatHelper.ValorDecimalToString(fato.ValorRendimentoBruto, 2, ',').ToString();

                var tributaveis = fatosGeradores.Where(f => f.DataFatoGerador == fato.DataFatoGerador && f.CodigoNaturezaRendimento.Equals("13002")).Select(f => new { ValorRendimentoBruto = f.ValorRendimentoBruto, ValorIRRF = f.ValorIRRF }).ToList();

                // With no "13002" entry on that date, vlrRendTrib and vlrIR are left unset instead
                // of being written as zero.
                if (tributaveis.Count() > 0)
                {
                    fatoGeradorPagamento.vlrRendTrib = FormatHelper.ValorDecimalToString(tributaveis.Sum(x => x.ValorRendimentoBruto), 2, ',').ToString();
                    fatoGeradorPagamento.vlrIR = FormatHelper.ValorDecimalToString(tributaveis.Sum(x => x.ValorIRRF), 2, ',').ToString();
                }

                // Under the XmlSerializer Specified convention, a false flag keeps indFciScp out
                // of the output.
                fatoGeradorPagamento.indFciScpSpecified = false;

                fatosGeradorPagamento.Add(fatoGeradorPagamento);
            }

            return fatosGeradorPagamento;

        }

        private List<pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgtoRendIsento> CriarTag_ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgtoRendIsento(List<BeneficiarioPessoaFisicaPagamentosFatoGerador> fatosGeradores, DateTime? dataFatoGerador)
        {
            var isento = new pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgtoRendIsento();
            var isentos = new List<pagBeneficiarioPF.ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgtoRendIsento>();

            var valoresIsentos = fatosGeradores.Where(f => f.DataFatoGerador == dataFatoGerador && f.CodigoNaturezaRendimento.Equals("12001")).Select(f => new { ValorRendimentoBruto = f.ValorRendimentoBruto }).ToList();

            if (valoresIsentos.Count() > 0)
            {
                isento.tpIsencao = 99;
                isento.vlrIsento = FormatHelper.ValorDecimalToString(valoresIsentos.Sum(x => x.ValorRendimentoBruto), 2, ',').ToString();
                isento.descRendimento = "Teste";

                isentos.Add(isento);
            }

            return isentos;
        }
    }
}
