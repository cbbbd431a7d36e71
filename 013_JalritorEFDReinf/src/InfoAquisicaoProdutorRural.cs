/*
 * Builds one signed evtAqProd event for each rural producer acquisition in a Reinf entity, then
 * packs those events into a single lot and sends it. The lot is serialized, stripped of
 * namespaces, saved to disk, schema-checked and transmitted with the given certificate. The
 * entity's VersaoLeiaute picks the path. "2" uses the v2_01_02 asynchronous schemas, reading a
 * protocol and polling for the result up to three times. Any other value uses the v1_05_01 schemas
 * and reads the events' results from the reception response. Both paths write into the same Reinf
 * instance: IdLote, XmlEnvio, XmlRetEnvio, Motivo, and each acquisition's retEventos. Motivo
 * containing "SUCESSO" decides which folder keeps the returned XML.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos;
using Jalritor.EFDReinf.Schemas.v1_05_01.evtAquisicaoProdRural;
using Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos;
using Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using System.Xml.Serialization;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Has no state of its own besides the xmlHelper field. Every send builds its events from the
    /// Reinf entity passed in and writes the outcome back into that same entity, so one instance
    /// can serve several calls in a row.
    /// </summary>
    public class InfoAquisicaoProdutorRural
    {

        public InfoAquisicaoProdutorRural()
        { }

        /// <summary>
        /// Shared helper used by the lot builders to read event ids, remove namespaces, build file
        /// names and save files. The per-event builders and return processors create their own
        /// local XmlHelper instead.
        /// </summary>
        XmlHelper xmlHelper = new XmlHelper();

        /// <summary>
        /// Entry point. It rejects an expired certificate, then runs the layout-specific send. A
        /// RegraDeNegocioException raised inside the send becomes text in reinf.Motivo instead of
        /// propagating. The same Reinf instance that was passed in is returned, holding whatever
        /// XmlEnvio, IdLote and per-acquisition results were filled before any failure.
        /// </summary>
        public Jalritor.EFDReinf.Entidade.Reinf EnviarEvento(Jalritor.EFDReinf.Entidade.Reinf reinf, X509Certificate2 certificado)
        {

            // The expiry check sits outside the try block, so an expired certificate reaches the
            // caller as a RegraDeNegocioException instead of being written to Motivo. The
            // expiration string is converted by ConversorHelper.Date and compared with the local
            // current time.
            if (Evvavex.Util.ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
            {
                throw new RegraDeNegocioException(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
            }


            // Only RegraDeNegocioException is caught. The plain Exception and ApplicationException
            // thrown by the lot builders and by ProcessarRetorno_V1 pass through to the caller
            // unchanged.
            try
            {
                // The test is an exact string comparison: only "2" selects the asynchronous path,
                // and any other layout value, such as "1", goes to the v1 path.
                if (reinf.VersaoLeiaute.Equals("2"))
                    EnviarEvento_V2(reinf, certificado);
                else
                    EnviarEvento_V1(reinf, certificado);
            }
            catch (RegraDeNegocioException ex)

            {

                // This replaces any Motivo already written by return processing. For example, a
                // polling round that stored "@…: ID1" and then threw "Erro: 1-…" leaves Motivo as
                // "Erro:Erro: 1-…".
                reinf.Motivo = "Erro:" + ex.Message;

            }

            return reinf;

        }
        /// <summary>
        /// Asynchronous send. It builds and signs every event, wraps them in an envioLoteEventos
        /// envelope carrying the contributor's registration, then saves, validates and transmits
        /// the lot. It reads the reception response and, when a protocol came back, polls for the
        /// processing result. Finally it saves the reception response to the success or error
        /// folder according to Motivo.
        /// </summary>
        private void EnviarEvento_V2(Jalritor.EFDReinf.Entidade.Reinf reinf, X509Certificate2 certificado)
        {

            // Patch_Arquivos derives the output folders from the start date and the save path.
            // Reinf_Envio, Reinf_EnvioRetorno and Reinf_EnvioRetornoErros are used below.
            Patch_Arquivos caminhos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
            // The base address depends on the environment type converted to a byte. The reception
            // API path is fixed, while the consultation path built later also needs the protocol.
            string URL = Jalritor.EFDReinf.WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            string API = Jalritor.EFDReinf.WebServiceURL.RetornaApiURLRecepcaoAssincrono();



            //Salvar os eventos do arquivo R-2055            
            List<AdquirenteAquisicaoProdutoRural> listaAdquirenteAquisicaoProdutoRural = new List<AdquirenteAquisicaoProdutoRural>();
            // Events are produced in the order adquirente, then acquisition, and they keep that
            // order inside the lot.
            listaAdquirenteAquisicaoProdutoRural = reinf.ListaAdquirenteAquisicaoProdutoRural;
            // Numbers events across all adquirentes, starting at 1. For example, two adquirentes
            // with 2 and 3 acquisitions give the numbers 1 to 5.
            int sequencialEvto = 0;

            //Inicializa lista de eventos assinados
            List<XmlDocument> xmlEventoAssinado = new List<XmlDocument>();

            // Every acquisition of every adquirente becomes one event. An empty list yields a lot
            // with no events, which is still serialized and sent.
            foreach (AdquirenteAquisicaoProdutoRural Adquirente in listaAdquirenteAquisicaoProdutoRural)
            {
                List<AquisicaoProdutorRural> listaAquisicaoProdutorRural = new List<AquisicaoProdutorRural>();
                listaAquisicaoProdutorRural = Adquirente.ListaAquisicaoProdutorRural;

                foreach (AquisicaoProdutorRural Aquisicao in listaAquisicaoProdutorRural)
                {
                    // Increments before the call, so the first event receives 1 and not 0.
                    sequencialEvto++;
                    //geração do XML
                    XmlDocument _xmlEventoTotal = GerarReinf(reinf, Aquisicao, sequencialEvto);
                    //assina o xml
                    XmlDocument _xmlEventoTotalAssinado = AssinarXML.AssinarXml(_xmlEventoTotal, "evtAqProd", certificado);
                    //adiciona o xml assinado a lista
                    xmlEventoAssinado.Add(_xmlEventoTotalAssinado);
                }
            }//Fim foreach adquirentes
            // Envelope layout: Reinf holds envioLoteEventos, which holds ideContribuinte and
            // eventos, which holds one TArquivoReinf per signed event.
            Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf _reinf = new Schemas.v2_01_02.envioLoteEventosAssincrono.Reinf();
            Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte identificacao = new Schemas.v2_01_02.envioLoteEventosAssincrono.TIdeContribuinte();
            identificacao.nrInsc = reinf.Contribuinte_nrInscricao;
            // The contributor's registration type is stored as a byte code, the same conversion
            // GerarReinf uses for ideContri.
            identificacao.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);

            Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventos _reinfLote = new Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventos();
            _reinfLote.ideContribuinte = identificacao;


            Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos _reinfEnvioLoteEventos = new Schemas.v2_01_02.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos();
            IList<Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf> _ListaTArquivoReinf = new List<Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf>();

            // This first instance is replaced on every pass of the loop below. Creating a fresh
            // TArquivoReinf each time keeps the list entries distinct; reusing one object would
            // make every entry point to the last event.
            Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf _ArquivoReinf = new Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf();

            foreach (XmlDocument xmlEvento in xmlEventoAssinado)
            {
                _ArquivoReinf = new Schemas.v2_01_02.envioLoteEventosAssincrono.TArquivoReinf();
                // The signed root element is embedded as is, so the signature computed over it is
                // carried into the lot.
                _ArquivoReinf.Any = xmlEvento.DocumentElement;

                //validações
                if (xmlEvento.GetElementsByTagName("evtAqProd").Count > 0)
                    _ArquivoReinf.Id = xmlHelper.PegarIDXML(xmlEvento, "id", "evtAqProd");
                else
                    throw new Exception("Não encontrado id do XML, quando adicionado ao lote!");

                _ListaTArquivoReinf.Add(_ArquivoReinf);
            }

            // The three assignments link the event array, the lot and the root. Serializing before
            // they are made would produce an empty envelope.
            _reinfEnvioLoteEventos.evento = _ListaTArquivoReinf.ToArray();
            _reinfLote.eventos = _reinfEnvioLoteEventos;
            _reinf.envioLoteEventos = _reinfLote;

            // Serialization returns a document. xmlFinal points to that same document, and LoadXml
            // replaces its content with the namespace-free text, so the save, validation and
            // transmission below all see the stripped form.
            XmlDocument documento = Evvavex.Serialization.Xml.XmlHelper.Serialize(_reinf, null);
            XmlDocument xmlFinal = new XmlDocument();
            xmlFinal = documento;
            xmlFinal.LoadXml(xmlHelper.RemoverNameSpaceXML(documento));


            // The lot is saved before validation and transmission, so the file exists even when
            // validation or sending throws. The file name comes from IdLote, which GerarReinf set
            // from the first acquisition's ID when it was empty, plus the ev2055_env prefix.
            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlFinal, caminhos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2055_env), reinf);
            // Schema validation runs on the stripped lot, the exact text that is sent next.
            Jalritor.EFDReinf.UtilReinf.ValidarXml.ValidarXMLEnvioLoteAquisicaoProdutorRural(xmlFinal);
            Jalritor.EFDReinf.UtilReinf.Transmissao Transmissao = new Jalritor.EFDReinf.UtilReinf.Transmissao();
            // The signed lot is posted with the certificate to the base URL plus the reception API
            // path, and the response comes back as a document.
            XmlDocument xmlRetorno = Transmissao.Transmitir(xmlFinal, certificado, URL, API);
            // Reads the reception response into the entity by reference. The check below relies on
            // it filling ProtocoloEnvioLote when the lot was accepted for processing.
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, xmlRetorno);

            // When no protocol came back, no polling happens, and Motivo keeps what
            // RetornoEnvioLote wrote.
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                // The sent lot is passed along so that each event's own sent XML can be cut out by
                // its Id when results arrive.
                ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlFinal);
            }

            // A case-sensitive substring test on whatever Motivo holds after polling. Only the
            // success branch stores the saved response in XmlRetEnvio. In both branches the file
            // saved is the reception response, not the consultation responses.
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(xmlRetorno, caminhos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2055_env_ret), null);
            }
            else
            {
                xmlHelper.SalvarXML(xmlRetorno, caminhos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2055_env_ret), null);
            }
        }

        /// <summary>
        /// Builds one evtAqProd document for one acquisition: ideEvento from the entity's event
        /// settings, ideContri from the contributor, and infoAquisProd from the matching adquirente
        /// and the acquisition's values. The result is serialized and reloaded without namespaces
        /// so AssinarXml signs the plain form.
        /// </summary>
        private XmlDocument GerarReinf(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao, int sequencialEvto)
        {
            Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.Reinf _reinf = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.Reinf();
            Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProd _ReinfEvtAqProd = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProd();
            _ReinfEvtAqProd.id = aquisicao.ID;
            // Only the first generated event fills an empty IdLote. For example, acquisitions with
            // IDs A and B leave IdLote as A, and that value later names the lot and return files.
            if (string.IsNullOrEmpty(reinf.IdLote))
                reinf.IdLote = aquisicao.ID.ToString();
            _ReinfEvtAqProd.ideEvento = CriarTag_ReinfEvtAqProdIdeEvento(reinf, aquisicao);
            _ReinfEvtAqProd.ideContri = CriarTag_ReinfEvtAqProdIdeContri(reinf);
            _ReinfEvtAqProd.infoAquisProd = CriarTag_ReinfEvtAqProdInfoAquisProd(reinf, aquisicao);
            _reinf.evtAqProd = _ReinfEvtAqProd;

            XmlDocument documento = Evvavex.Serialization.Xml.XmlHelper.Serialize(_reinf, null);
            XmlHelper funcoesXMLHelper = new XmlHelper();
            // Reloads the same document with the namespace-free text, so the caller receives the
            // stripped XML.
            documento.LoadXml(funcoesXMLHelper.RemoverNameSpaceXML(documento));

            return documento;
        }

        /// <summary>
        /// Fills event identification. The retification flag, environment type and emission process
        /// are stored as byte codes, and the period and process version are copied unchanged.
        /// </summary>
        private Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdIdeEvento CriarTag_ReinfEvtAqProdIdeEvento(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao)
        {
            var _ReinfEvtAqProdIdeEvento = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdIdeEvento();

            _ReinfEvtAqProdIdeEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            // The receipt number is set only for a retification. For an original event it stays at
            // its default.
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
                _ReinfEvtAqProdIdeEvento.nrRecibo = aquisicao.Evento_numeroRecibo;
            _ReinfEvtAqProdIdeEvento.perApur = reinf.Evento_periodoApuracao;
            _ReinfEvtAqProdIdeEvento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
            _ReinfEvtAqProdIdeEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            _ReinfEvtAqProdIdeEvento.verProc = reinf.Evento_versaoProcesso;

            return _ReinfEvtAqProdIdeEvento;
        }

        /// <summary>
        /// The contributor block repeats the same registration type and number that the lot
        /// envelope carries.
        /// </summary>
        private Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdIdeContri CriarTag_ReinfEvtAqProdIdeContri(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdIdeContri _ReinfEvtAqProdIdeContri = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdIdeContri();
            _ReinfEvtAqProdIdeContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            _ReinfEvtAqProdIdeContri.nrInsc = reinf.Contribuinte_nrInscricao;
            return _ReinfEvtAqProdIdeContri;
        }

        /// <summary>
        /// Wraps the single ideEstabAdquir block. Each event carries exactly one establishment and
        /// one producer.
        /// </summary>
        private Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProd CriarTag_ReinfEvtAqProdInfoAquisProd(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao)
        {
            Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProd _ReinfEvtAqProdInfoAquisProd = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProd();

            _ReinfEvtAqProdInfoAquisProd.ideEstabAdquir = CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquir(reinf, aquisicao);
            return _ReinfEvtAqProdInfoAquisProd;
        }

        /// <summary>
        /// Resolves the acquiring establishment by company code instead of by the adquirente whose
        /// loop produced the event. Its registration type and number then go into the event.
        /// </summary>
        private Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquir CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquir(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao)
        {
            Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquir _AquisProdIdeEstabAdquir = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquir();
            // Takes the first adquirente with the same CodEmpresas. When none matches,
            // adquirenteUtilizado is null and the next line throws NullReferenceException, which
            // EnviarEvento does not catch.
            AdquirenteAquisicaoProdutoRural adquirenteUtilizado = reinf.ListaAdquirenteAquisicaoProdutoRural.Where(x => x.CodEmpresas == aquisicao.CodEmpresas).FirstOrDefault();
            // The enum value is first mapped to its id by EnumHelper.RetornaIdDoEnumerado and then
            // converted to a byte.
            _AquisProdIdeEstabAdquir.tpInscAdq = ConversorHelper.Byte(EnumHelper.RetornaIdDoEnumerado<TipoInscricaoAdquirente>(adquirenteUtilizado.Adquirente_tipoInscricaoEstabelecimento));
            _AquisProdIdeEstabAdquir.nrInscAdq = adquirenteUtilizado.Adquirente_nrInscricaoEstabelecimento;

            _AquisProdIdeEstabAdquir.ideProdutor = CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor(aquisicao);
            return _AquisProdIdeEstabAdquir;
        }

        /// <summary>
        /// Identifies the producer with a byte-coded registration type and its number, and attaches
        /// the acquisition detail.
        /// </summary>
        private Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor(AquisicaoProdutorRural aquisicao)
        {
            Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor();
            _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.tpInscProd = ConversorHelper.Byte(EnumHelper.RetornaIdDoEnumerado<TipoInscricaoProdutor>(aquisicao.tipoInscricaoProdutor));
            _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.nrInscProd = aquisicao.nrInscricaoProdutor;
            // indOpcCP is set only for non-blank text. Null, empty or whitespace leave it at its
            // default.
            if (!string.IsNullOrWhiteSpace(aquisicao.indicadorContribuicaoFolhaPagamento))
                _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.indOpcCP = aquisicao.indicadorContribuicaoFolhaPagamento;
            _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.detAquis = CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis(aquisicao);
            return _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor;
        }

        /// <summary>
        /// Always returns an array with exactly one detAquis entry, built from the acquisition's
        /// indicator and its four amounts.
        /// </summary>
        private Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis[] CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis(AquisicaoProdutorRural aquisicao)
        {
            Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis _TS3071OrigemProcJudDedS = new Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis();
            List<Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis> _ListaS3071OrigemProcJudDedS = new List<Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural.ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis>();
            // The entry is added before its fields are set. Because it is a reference, the values
            // assigned below still appear in the returned array.
            _ListaS3071OrigemProcJudDedS.Add(_TS3071OrigemProcJudDedS);

            _TS3071OrigemProcJudDedS.indAquis = ConversorHelper.Byte(EnumHelper.RetornaIdDoEnumerado<Jalritor.Util.IndicativoAquisicaoProdutorRural>(aquisicao.indicativoAquisicao));
            // Each amount is formatted by FormatHelper.ValorDecimalToString with two decimal
            // places and ',' passed as the separator.
            _TS3071OrigemProcJudDedS.vlrBruto = FormatHelper.ValorDecimalToString(aquisicao.valorBruto, 2, ',');
            _TS3071OrigemProcJudDedS.vlrCPDescPR = FormatHelper.ValorDecimalToString(aquisicao.valorContribuicaoPrevidenciaria, 2, ',');
            _TS3071OrigemProcJudDedS.vlrRatDescPR = FormatHelper.ValorDecimalToString(aquisicao.valorRAT, 2, ',');
            _TS3071OrigemProcJudDedS.vlrSenarDesc = FormatHelper.ValorDecimalToString(aquisicao.valorSenar, 2, ',');

            return _ListaS3071OrigemProcJudDedS.ToArray();
        }

        /// <summary>
        /// Reads one consultation response. Response codes 2 and 3 carry per-event totalizers,
        /// which are matched back to acquisitions. Any other code either throws or records an error
        /// text, and code 1 returns without throwing so the caller can poll again. Motivo is
        /// rewritten on every call, and the response code is returned.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Entidade.Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            // An empty response is rejected as a business error, so EnviarEvento records it in
            // Motivo.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }
            string strErrosEventos = "";
            string strErrosRetornoEvento = "";

            XmlHelper funcoesXMLHelper = new XmlHelper();

            Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf _Retornoreinf = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);
            Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono _ReinfRetornoReinfRetornoLoteEventos = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
            _ReinfRetornoReinfRetornoLoteEventos = _Retornoreinf.retornoLoteEventosAssincrono;

            Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus _Status = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();
            _Status = _ReinfRetornoReinfRetornoLoteEventos.status;

          
            string _CodReinfDocStatusRetorno = string.Empty;
            string _DescRetorno = string.Empty;
            // Only 2 and 3 lead to per-event parsing. A response of 1 goes to the else branch,
            // returns 1, and leaves Motivo as "Erro: 1-<descResposta>".
            if (_Status.cdResposta == 2 || _Status.cdResposta == 3)
            {
                // With no retornoEventos, nothing is matched, and Motivo becomes empty because
                // both text parts are still blank.
                if (_Retornoreinf.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos _ReinfRetornoLoteEventosRetornoEventos = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    _ReinfRetornoLoteEventosRetornoEventos = _ReinfRetornoReinfRetornoLoteEventos.retornoEventos;

                    if (_ReinfRetornoLoteEventosRetornoEventos.evento.Count() > 0)
                    {

                        Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento[] _ListaTArquivoReinfRetorno = _ReinfRetornoLoteEventosRetornoEventos.evento;

                        foreach (Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento _ArquivoReinf in _ListaTArquivoReinfRetorno)
                        {
                            // Each event's return element is copied into its own document so that
                            // it can be deserialized on its own as a totalizer Reinf.
                            System.Xml.XmlElement xmlElemento = _ArquivoReinf.retornoEvento;
                            XmlDocument xmlDocumento = new System.Xml.XmlDocument();
                            xmlDocumento.LoadXml(xmlElemento.OuterXml);
                            // Event returns without an evtTotal element are skipped without any
                            // message.
                            if (xmlDocumento.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.Reinf _evtTotal = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.Reinf>(xmlDocumento);
                                Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal _evtTotalObj = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal();
                                _evtTotalObj = _evtTotal.evtTotal;
                                Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno _evtTotalIdeRecRetorno = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                _evtTotalIdeRecRetorno = _evtTotalObj.ideRecRetorno;
                                Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus _TStatus = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus();
                                _TStatus = _evtTotalIdeRecRetorno.ideStatus;

                                Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv _evtInfoRecEv = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                _evtInfoRecEv = _evtTotalObj.infoRecEv;
                                Entidade.AquisicaoProdutorRural _AquisicaoProdutorRural = null;
                                List<AdquirenteAquisicaoProdutoRural> lstAdquirenteAquisicaoProdutoRural = reinf.ListaAdquirenteAquisicaoProdutoRural;
                                // Searches every adquirente for the acquisition whose ID equals
                                // the returned idEv and stops at the first hit. With no match the
                                // pointer stays null and none of the branches below run.
                                foreach (AdquirenteAquisicaoProdutoRural adquirenteAquisicaoProdutoRural in lstAdquirenteAquisicaoProdutoRural)
                                {
                                    _AquisicaoProdutorRural = adquirenteAquisicaoProdutoRural.ListaAquisicaoProdutorRural.FirstOrDefault(x => x.ID.Equals(_evtInfoRecEv.idEv));
                                    if (_AquisicaoProdutorRural != null)
                                        break;
                                }

                                // Code 1 collects every occurrence as "code-description", one per
                                // line. For example, occurrences (10, a) and (20, b) on event E1
                                // add "@Erro:E1\n 10-a\n20-b" to the error text.
                                if (_TStatus.cdRetorno == 1 && _AquisicaoProdutorRural != null)
                                {
                                    List<Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs> _regOcorrs = new List<Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                    // ToList runs on regOcorrs directly, so a null occurrence list
                                    // throws ArgumentNullException here.
                                    _regOcorrs = _TStatus.regOcorrs.ToList<Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                    string strErrosEvento = "";
                                    foreach (Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs regOcorr in _regOcorrs)
                                    {

                                        if (!string.IsNullOrEmpty(strErrosEvento))
                                            strErrosEvento += "\n";
                                        strErrosEvento += string.Format("{0}-{1}", regOcorr.codResp, regOcorr.dscResp);
                                    }

                                    // Error texts from several events are chained one after
                                    // another, and none of them is overwritten.
                                    if (strErrosEvento.Length > 0)
                                        strErrosRetornoEvento += "@Erro:" + _ArquivoReinf.Id.ToString() + "\n " + strErrosEvento;


                                    Entidade.Retornos _retEventos = new Retornos();
                                    _retEventos.codRetorno = _TStatus.cdRetorno;
                                    _retEventos.tpEv = _evtInfoRecEv.tpEv;
                                    // Cuts out this event's XML from the sent lot and from the
                                    // response by matching idEv against the "Id" attribute. The v1
                                    // processor uses "id" instead.
                                    _retEventos.XmlEnvio = funcoesXMLHelper.PegarXML(xmlEnvio, _evtInfoRecEv.idEv, "Id");
                                    _retEventos.XmlRetEnvio = funcoesXMLHelper.PegarXML(xmlRetorno, _evtInfoRecEv.idEv, "Id");

                                    _AquisicaoProdutorRural.retEventos = _retEventos;

                                }
                                else if (_TStatus.cdRetorno == 0 && _AquisicaoProdutorRural != null)
                                {

                                    // This first assignment is overwritten a few lines below.
                                    // _DescRetorno is a single string, so when several events
                                    // succeed only the last one's "@description: idEv" text
                                    // reaches Motivo.
                                    _DescRetorno = _TStatus.descRetorno;

                                    Entidade.Retornos _retEventos = new Retornos();
                                    _retEventos.codRetorno = _TStatus.cdRetorno;
                                    _retEventos.dhProcess = _evtInfoRecEv.dhProcess;
                                    _retEventos.hash = _evtInfoRecEv.hash;
                                    _retEventos.tpEv = _evtInfoRecEv.tpEv;
                                    // The base receipt number comes from infoRecEv here, whereas
                                    // the v1 processor reads it from infoTotal.
                                    _retEventos.nrRecArqBase = _evtInfoRecEv.nrRecArqBase;
                                    _retEventos.XmlEnvio = funcoesXMLHelper.PegarXML(xmlEnvio, _evtInfoRecEv.idEv, "Id");
                                    _retEventos.XmlRetEnvio = funcoesXMLHelper.PegarXML(xmlRetorno, _evtInfoRecEv.idEv, "Id");
                                    _AquisicaoProdutorRural.retEventos = _retEventos;
                                    _DescRetorno = "@" + _TStatus.descRetorno + ": " + _evtInfoRecEv.idEv;
                                }
                                else if (_TStatus.cdRetorno == 2 && _AquisicaoProdutorRural != null)
                                {

                                    // Code 2 stores the entry protocol number in place of a
                                    // receipt, and sets the same "@description: idEv" text as code
                                    // 0.
                                    _DescRetorno = _TStatus.descRetorno;

                                    Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal _evtInfoTotal = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    _evtInfoTotal = _evtTotalObj.infoTotal;

                                    Entidade.Retornos _retEventos = new Retornos();
                                    _retEventos.codRetorno = _TStatus.cdRetorno;
                                    _retEventos.dhProcess = _evtInfoRecEv.dhProcess;
                                    _retEventos.hash = _evtInfoRecEv.hash;
                                    _retEventos.tpEv = _evtInfoRecEv.tpEv;
                                    _retEventos.nrProtEnt = _evtInfoRecEv.nrProtEntr;
                                    _retEventos.XmlEnvio = funcoesXMLHelper.PegarXML(xmlEnvio, _evtInfoRecEv.idEv, "Id");
                                    _retEventos.XmlRetEnvio = funcoesXMLHelper.PegarXML(xmlRetorno, _evtInfoRecEv.idEv, "Id");
                                    _AquisicaoProdutorRural.retEventos = _retEventos;
                                    _DescRetorno = "@" + _TStatus.descRetorno + ": " + _evtInfoRecEv.idEv;


                                }
                            }
                        }
                    }
                }

            }
            else
            {
                // For codes other than 2 and 3, listed occurrences take precedence. Only the first
                // occurrence is reported, as "code-description", through a
                // RegraDeNegocioException.
                Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TOcorrenciasOcorrencia[] ocorrAssinc = _Status.ocorrencias;

                if (ocorrAssinc != null)
                {
                    throw new RegraDeNegocioException(string.Format("{0}-{1}", ocorrAssinc[0].codigo, ocorrAssinc[0].descricao));
                }
                else
                {
                    _DescRetorno = string.Format("Erro: {0}-{1}", _Status.cdResposta, _Status.descResposta);
                    // Code 1 does not throw. Its "Erro: 1-…" text stays in _DescRetorno, and the
                    // caller treats the returned 1 as a reason to query again.
                    if (_Status.cdResposta != 1)
                    {
                        throw new RegraDeNegocioException(_DescRetorno);
                    }
                }
            }
            // The per-event description comes first, followed by all error blocks, for example
            // "@<description>: E2@Erro:E3\n 10-a". Each polling round replaces the previous
            // Motivo.
            reinf.Motivo = _DescRetorno + strErrosRetornoEvento;

            int iRetRecepcao = 0;
            // The lot response code is returned unchanged. Only the value 1 keeps
            // ConsultarProcessamentoProtocolo polling.
            iRetRecepcao = _Status.cdResposta;


            return iRetRecepcao;

        }

        /// <summary>
        /// Polls the processing result of the lot sent under reinf.ProtocoloEnvioLote. It makes at
        /// most three queries, each after a 3-second pause, about 9 seconds of sleep in total. It
        /// stops as soon as a response code other than 1 arrives. After three answers of 1, Motivo
        /// keeps the last "Erro: 1-…" text.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Jalritor.EFDReinf.Entidade.Reinf reinf,
                                                    X509Certificate2 certificado,
                                                    XmlDocument xmlEnvio)
        {
            string URL = Jalritor.EFDReinf.WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            string API;


            // The consultation path embeds the protocol, so it must be set before this method is
            // called, as EnviarEvento_V2 checks.
            API = Jalritor.EFDReinf.WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);
          

            int i = 1;
            while (i <= 3)
            {
                // The pause also precedes the first query and blocks the calling thread.
                System.Threading.Thread.Sleep(3000);
                //Consultando o processamento do lote de eventos 
                Transmissao Transmissao = new Transmissao();
                XmlDocument xmlRetorno = Transmissao.ConsultarProtocoloLote(certificado, URL, API);

                // A RegraDeNegocioException thrown while reading a response ends the loop at once
                // and reaches EnviarEvento's catch.
                int retRecepcao = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, xmlRetorno);
                if (retRecepcao != 1)
                {
                    break;
                }
                i++;
            }
        }

        /// <summary>
        /// Synchronous send using the v1 schemas. Event building, signing and the save, validate,
        /// transmit sequence match EnviarEvento_V2. The URL comes from DefineURL(reinf), the lot
        /// envelope has no contributor block, and the event results are read straight from the
        /// transmission response, without a protocol or polling.
        /// </summary>
        private void EnviarEvento_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, X509Certificate2 certificado)
        {

            Patch_Arquivos caminhos = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
            string URL = Jalritor.EFDReinf.WebServiceURL.DefineURL(reinf);

            //Salvar os eventos do arquivo R-2055            
            List<AdquirenteAquisicaoProdutoRural> listaAdquirenteAquisicaoProdutoRural = new List<AdquirenteAquisicaoProdutoRural>();
            listaAdquirenteAquisicaoProdutoRural = reinf.ListaAdquirenteAquisicaoProdutoRural;
            // As in the v2 path, the count runs across all adquirentes starting at 1 and is handed
            // to GerarReinf_V1.
            int sequencialEvto = 0;

            //Inicializa lista de eventos assinados
            List<XmlDocument> xmlEventoAssinado = new List<XmlDocument>();

            foreach (AdquirenteAquisicaoProdutoRural Adquirente in listaAdquirenteAquisicaoProdutoRural)
            {
                List<AquisicaoProdutorRural> listaAquisicaoProdutorRural = new List<AquisicaoProdutorRural>();
                listaAquisicaoProdutorRural = Adquirente.ListaAquisicaoProdutorRural;

                foreach (AquisicaoProdutorRural Aquisicao in listaAquisicaoProdutorRural)
                {
                    sequencialEvto++;
                    //geração do XML
                    XmlDocument _xmlEventoTotal = GerarReinf_V1(reinf, Aquisicao, sequencialEvto);
                    //assina o xml
                    XmlDocument _xmlEventoTotalAssinado = AssinarXML.AssinarXml(_xmlEventoTotal, "evtAqProd", certificado);
                    //adiciona o xml assinado a lista
                    xmlEventoAssinado.Add(_xmlEventoTotalAssinado);
                }
            }

            // The v1 lot is Reinf holding loteEventos, which holds the evento array, with no
            // ideContribuinte.
            Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.Reinf _reinf = new Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.Reinf();
            Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos _reinfLote = new Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.ReinfLoteEventos();
            IList<Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf> _ListaTArquivoReinf = new List<Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf>();
            Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf _ArquivoReinf = new Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos.TArquivoeReinf();


            foreach (XmlDocument xmlEvento in xmlEventoAssinado)
            {
                // A fresh entry for each event, for the same reason as in the v2 loop. Here the id
                // property is lower-case.
                _ArquivoReinf = new TArquivoeReinf();
                _ArquivoReinf.Any = xmlEvento.DocumentElement;

                //validações
                if (xmlEvento.GetElementsByTagName("evtAqProd").Count > 0)
                    _ArquivoReinf.id = xmlHelper.PegarIDXML(xmlEvento, "id", "evtAqProd");
                else
                    throw new Exception("Não encontrado id do XML, quando adicionado ao lote!");

                _ListaTArquivoReinf.Add(_ArquivoReinf);
            }

            _reinfLote.evento = _ListaTArquivoReinf.ToArray();
            _reinf.loteEventos = _reinfLote;

            XmlDocument documento = Evvavex.Serialization.Xml.XmlHelper.Serialize(_reinf, null);
            XmlDocument xmlFinal = new XmlDocument();
            xmlFinal = documento;
            // Same in-place reload as the v2 path: the namespace-free text replaces the serialized
            // content before saving, validation and sending.
            xmlFinal.LoadXml(xmlHelper.RemoverNameSpaceXML(documento));

            reinf.XmlEnvio = xmlHelper.SalvarXML(xmlFinal, caminhos.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2055_env), reinf);
            Jalritor.EFDReinf.UtilReinf.ValidarXml.ValidarXMLEnvioLoteAquisicaoProdutorRural(xmlFinal);
            Jalritor.EFDReinf.UtilReinf.Transmissao Transmissao = new Jalritor.EFDReinf.UtilReinf.Transmissao();
            // This overload takes only the full URL, with no separate API path.
            XmlDocument xmlRetorno = Transmissao.Transmitir(xmlFinal, certificado, URL);
            // Fills Motivo and the per-acquisition results. Its ApplicationException and Exception
            // failures are not RegraDeNegocioException, so they escape EnviarEvento without
            // touching Motivo.
            ProcessarRetorno_V1(reinf, xmlFinal, xmlRetorno);
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(xmlRetorno, caminhos.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2055_env_ret), null);
            }
            else
            {
                xmlHelper.SalvarXML(xmlRetorno, caminhos.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2055_env_ret), null);
            }
        }

        /// <summary>
        /// Same construction as GerarReinf, using the v1_05_01 classes. It also fills an empty
        /// IdLote from the first acquisition's ID.
        /// </summary>
        private XmlDocument GerarReinf_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao, int sequencialEvto)
        {
            Jalritor.EFDReinf.Schemas.v1_05_01.evtAquisicaoProdRural.Reinf _reinf = new Jalritor.EFDReinf.Schemas.v1_05_01.evtAquisicaoProdRural.Reinf();
            Jalritor.EFDReinf.Schemas.v1_05_01.evtAquisicaoProdRural.ReinfEvtAqProd _ReinfEvtAqProd = new Jalritor.EFDReinf.Schemas.v1_05_01.evtAquisicaoProdRural.ReinfEvtAqProd();
            _ReinfEvtAqProd.id = aquisicao.ID;
            if (string.IsNullOrEmpty(reinf.IdLote))
                reinf.IdLote = aquisicao.ID.ToString();
            _ReinfEvtAqProd.ideEvento = CriarTag_ReinfEvtAqProdIdeEvento_V1(reinf, aquisicao);
            _ReinfEvtAqProd.ideContri = CriarTag_ReinfEvtAqProdIdeContri_V1(reinf);
            _ReinfEvtAqProd.infoAquisProd = CriarTag_ReinfEvtAqProdInfoAquisProd_V1(reinf, aquisicao);
            _reinf.evtAqProd = _ReinfEvtAqProd;

            XmlDocument documento = Evvavex.Serialization.Xml.XmlHelper.Serialize(_reinf, null);
            XmlHelper funcoesXMLHelper = new XmlHelper();
            documento.LoadXml(funcoesXMLHelper.RemoverNameSpaceXML(documento));

            return documento;
        }

        /// <summary>
        /// Same fields as the v2 ideEvento, except that tpAmb is converted to an unsigned 32-bit
        /// value and the v1 layout can also carry retifS1250.
        /// </summary>
        private ReinfEvtAqProdIdeEvento CriarTag_ReinfEvtAqProdIdeEvento_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao)
        {
            var _ReinfEvtAqProdIdeEvento = new ReinfEvtAqProdIdeEvento();

            _ReinfEvtAqProdIdeEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
                _ReinfEvtAqProdIdeEvento.nrRecibo = aquisicao.Evento_numeroRecibo;
            _ReinfEvtAqProdIdeEvento.perApur = reinf.Evento_periodoApuracao;
            // Convert.ToUInt32 on the enum yields its underlying numeric value.
            _ReinfEvtAqProdIdeEvento.tpAmb = Convert.ToUInt32(reinf.Evento_tipoAmbiente);
            _ReinfEvtAqProdIdeEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            _ReinfEvtAqProdIdeEvento.verProc = reinf.Evento_versaoProcesso;
            // retifS1250 is set only when the entity's text is not blank.
            if (!string.IsNullOrWhiteSpace(reinf.RetificaoeSocial1250))
                _ReinfEvtAqProdIdeEvento.retifS1250 = reinf.RetificaoeSocial1250;

            return _ReinfEvtAqProdIdeEvento;
        }

        private ReinfEvtAqProdIdeContri CriarTag_ReinfEvtAqProdIdeContri_V1(Jalritor.EFDReinf.Entidade.Reinf reinf)
        {
            ReinfEvtAqProdIdeContri _ReinfEvtAqProdIdeContri = new ReinfEvtAqProdIdeContri();
            _ReinfEvtAqProdIdeContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            _ReinfEvtAqProdIdeContri.nrInsc = reinf.Contribuinte_nrInscricao;
            return _ReinfEvtAqProdIdeContri;
        }

        private ReinfEvtAqProdInfoAquisProd CriarTag_ReinfEvtAqProdInfoAquisProd_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao)
        {
            ReinfEvtAqProdInfoAquisProd _ReinfEvtAqProdInfoAquisProd = new ReinfEvtAqProdInfoAquisProd();

            _ReinfEvtAqProdInfoAquisProd.ideEstabAdquir = CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquir_V1(reinf, aquisicao);
            return _ReinfEvtAqProdInfoAquisProd;
        }

        private ReinfEvtAqProdInfoAquisProdIdeEstabAdquir CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquir_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, AquisicaoProdutorRural aquisicao)
        {
            ReinfEvtAqProdInfoAquisProdIdeEstabAdquir _AquisProdIdeEstabAdquir = new ReinfEvtAqProdInfoAquisProdIdeEstabAdquir();
            // Same first-match lookup by CodEmpresas as the v2 builder. With no match the next
            // line throws NullReferenceException.
            AdquirenteAquisicaoProdutoRural adquirenteUtilizado = reinf.ListaAdquirenteAquisicaoProdutoRural.Where(x => x.CodEmpresas == aquisicao.CodEmpresas).FirstOrDefault();
            _AquisProdIdeEstabAdquir.tpInscAdq = ConversorHelper.Byte(EnumHelper.RetornaIdDoEnumerado<TipoInscricaoAdquirente>(adquirenteUtilizado.Adquirente_tipoInscricaoEstabelecimento));
            _AquisProdIdeEstabAdquir.nrInscAdq = adquirenteUtilizado.Adquirente_nrInscricaoEstabelecimento;

            _AquisProdIdeEstabAdquir.ideProdutor = CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor_V1(aquisicao);
            return _AquisProdIdeEstabAdquir;
        }

        private ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor_V1(AquisicaoProdutorRural aquisicao)
        {
            ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor = new ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor();
            _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.tpInscProd = ConversorHelper.Byte(EnumHelper.RetornaIdDoEnumerado<TipoInscricaoProdutor>(aquisicao.tipoInscricaoProdutor));
            _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.nrInscProd = aquisicao.nrInscricaoProdutor;
            // indOpcCP is optional here as well: blank text leaves it unset.
            if (!string.IsNullOrWhiteSpace(aquisicao.indicadorContribuicaoFolhaPagamento))
                _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.indOpcCP = aquisicao.indicadorContribuicaoFolhaPagamento;
            _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor.detAquis = CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis_V1(aquisicao);
            return _ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor;
        }

        /// <summary>
        /// Returns a single-entry detAquis array with the same two-decimal ',' formatting as the v2
        /// builder.
        /// </summary>
        private ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis[] CriarTag_ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis_V1(AquisicaoProdutorRural aquisicao)
        {
            ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis _TS3071OrigemProcJudDedS = new ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis();
            List<ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis> _ListaS3071OrigemProcJudDedS = new List<ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis>();
            _ListaS3071OrigemProcJudDedS.Add(_TS3071OrigemProcJudDedS);

            _TS3071OrigemProcJudDedS.indAquis = ConversorHelper.Byte(EnumHelper.RetornaIdDoEnumerado<Jalritor.Util.IndicativoAquisicaoProdutorRural>(aquisicao.indicativoAquisicao));
            _TS3071OrigemProcJudDedS.vlrBruto = FormatHelper.ValorDecimalToString(aquisicao.valorBruto, 2, ',');
            _TS3071OrigemProcJudDedS.vlrCPDescPR = FormatHelper.ValorDecimalToString(aquisicao.valorContribuicaoPrevidenciaria, 2, ',');
            _TS3071OrigemProcJudDedS.vlrRatDescPR = FormatHelper.ValorDecimalToString(aquisicao.valorRAT, 2, ',');
            _TS3071OrigemProcJudDedS.vlrSenarDesc = FormatHelper.ValorDecimalToString(aquisicao.valorSenar, 2, ',');

            return _ListaS3071OrigemProcJudDedS.ToArray();
        }

        /// <summary>
        /// Reads the synchronous reception response. Status "0" means per-event totalizers follow,
        /// which are matched to acquisitions by idEv. Any other status throws an
        /// ApplicationException with the returned description.
        /// </summary>
        private void ProcessarRetorno_V1(Jalritor.EFDReinf.Entidade.Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string _DescRetorno = "";
            string strErrosRetornoEvento = "";

            // At this point _DescRetorno is still blank, so an empty response throws an Exception
            // with an empty message.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new Exception(_DescRetorno);
            }

            XmlHelper funcoesXMLHelper = new XmlHelper();

            Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.Reinf _Retornoreinf = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.Reinf>(xmlRetorno);
            Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos _ReinfRetornoReinfRetornoLoteEventos = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos();
            _ReinfRetornoReinfRetornoLoteEventos = _Retornoreinf.retornoLoteEventos;

            Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TStatus _Status = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TStatus();
            _Status = _ReinfRetornoReinfRetornoLoteEventos.status;

            // The status is compared as the string "0", not as a number.
            if (_Status.cdStatus == "0")
            {
                Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos _ReinfRetornoLoteEventosRetornoEventos = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos();
                _ReinfRetornoLoteEventosRetornoEventos = _ReinfRetornoReinfRetornoLoteEventos.retornoEventos;

                List<Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf> _ListaTArquivoReinfRetorno = new List<Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf>();
                if (_ReinfRetornoLoteEventosRetornoEventos.evento.Count() > 0)
                {
                    _ListaTArquivoReinfRetorno = _ReinfRetornoLoteEventosRetornoEventos.evento.ToList<Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf>();
                    if (_ListaTArquivoReinfRetorno.Count > 0)
                    {
                        foreach (Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf _ArquivoReinf in _ListaTArquivoReinfRetorno)
                        {
                            System.Xml.XmlElement xmlElemento = _ArquivoReinf.Any;
                            XmlDocument xmlDocumento = new System.Xml.XmlDocument();
                            xmlDocumento.LoadXml(xmlElemento.OuterXml);
                            // Only event returns containing evtTotal are read. Others are skipped.
                            if (xmlDocumento.GetElementsByTagName("evtTotal").Count > 0)
                            {

                                Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.Reinf _evtTotal = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.Reinf>(xmlDocumento);
                                Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal _evtTotalObj = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal();
                                _evtTotalObj = _evtTotal.evtTotal;
                                Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno _evtTotalIdeRecRetorno = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                _evtTotalIdeRecRetorno = _evtTotalObj.ideRecRetorno;
                                Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TStatus _TStatus = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TStatus();
                                _TStatus = _evtTotalIdeRecRetorno.ideStatus;
                                // Code 1 builds the same "code-description" lines as the v2
                                // processor, but the block prefix has a space: "@Erro: E1\n 10-a".
                                if (_TStatus.cdRetorno == 1)
                                {
                                    List<Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias> rgisOcorrencias = new List<Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    rgisOcorrencias = _TStatus.regOcorrs.ToList<Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    string strErrosEvento = "";
                                    foreach (Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias rgisOcorr in rgisOcorrencias)
                                    {

                                        if (!string.IsNullOrEmpty(strErrosEvento))
                                            strErrosEvento += "\n";
                                        strErrosEvento += string.Format("{0}-{1}", rgisOcorr.codResp, rgisOcorr.dscResp);
                                    }

                                    if (strErrosEvento.Length > 0)
                                        strErrosRetornoEvento += "@Erro: " + _ArquivoReinf.id.ToString() + "\n " + strErrosEvento;

                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv _evtInfoRecEv = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    _evtInfoRecEv = _evtTotalObj.infoRecEv;
                                    List<Entidade.AdquirenteAquisicaoProdutoRural> lstAdquirenteAquisicaoProdutoRural = reinf.ListaAdquirenteAquisicaoProdutoRural;
                                    foreach (AdquirenteAquisicaoProdutoRural adquirenteAquisicaoProdutoRural in lstAdquirenteAquisicaoProdutoRural)
                                    {
                                        // The first adquirente holding the acquisition receives
                                        // the result, and the break stops the search. Unmatched
                                        // idEv values are ignored.
                                        Entidade.AquisicaoProdutorRural _AquisicaoProdutorRural = adquirenteAquisicaoProdutoRural.ListaAquisicaoProdutorRural.FirstOrDefault(x => x.ID.Equals(_evtInfoRecEv.idEv));
                                        if (_AquisicaoProdutorRural != null)
                                        {
                                            Entidade.Retornos _retEventos = new Retornos();
                                            _retEventos.codRetorno = _TStatus.cdRetorno;
                                            _retEventos.tpEv = _evtInfoRecEv.tpEv;
                                            // The event's XML is cut out by the lower-case "id"
                                            // attribute, which matches the attribute name the v1
                                            // lot uses.
                                            _retEventos.XmlEnvio = funcoesXMLHelper.PegarXML(xmlEnvio, _evtInfoRecEv.idEv, "id");
                                            _retEventos.XmlRetEnvio = funcoesXMLHelper.PegarXML(xmlRetorno, _evtInfoRecEv.idEv, "id");

                                            _AquisicaoProdutorRural.retEventos = _retEventos;
                                            break;
                                        }
                                    }

                                }
                                else if (_TStatus.cdRetorno == 0)
                                {
                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv _evtInfoRecEv = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    _evtInfoRecEv = _evtTotalObj.infoRecEv;

                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal _evtInfoTotal = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    _evtInfoTotal = _evtTotalObj.infoTotal;

                                    List<Entidade.AdquirenteAquisicaoProdutoRural> lstAdquirenteAquisicaoProdutoRural = reinf.ListaAdquirenteAquisicaoProdutoRural;
                                    foreach (AdquirenteAquisicaoProdutoRural adquirenteAquisicaoProdutoRural in lstAdquirenteAquisicaoProdutoRural)
                                    {
                                        Entidade.AquisicaoProdutorRural _AquisicaoProdutorRural = adquirenteAquisicaoProdutoRural.ListaAquisicaoProdutorRural.FirstOrDefault(x => x.ID.Equals(_evtInfoRecEv.idEv));
                                        if (_AquisicaoProdutorRural != null)
                                        {
                                            Entidade.Retornos _retEventos = new Retornos();
                                            _retEventos.codRetorno = _TStatus.cdRetorno;
                                            _retEventos.dhProcess = _evtInfoRecEv.dhProcess;
                                            _retEventos.hash = _evtInfoRecEv.hash;
                                            _retEventos.tpEv = _evtInfoRecEv.tpEv;
                                            _retEventos.nrRecArqBase = _evtInfoTotal.nrRecArqBase;
                                            _retEventos.XmlEnvio = funcoesXMLHelper.PegarXML(xmlEnvio, _evtInfoRecEv.idEv, "id");
                                            _retEventos.XmlRetEnvio = funcoesXMLHelper.PegarXML(xmlRetorno, _evtInfoRecEv.idEv, "id");
                                            _AquisicaoProdutorRural.retEventos = _retEventos;
                                            // Set only when an acquisition matched. Each later
                                            // success overwrites it, so Motivo keeps the last one.
                                            _DescRetorno = "@" + _TStatus.descRetorno + ": " + _evtInfoRecEv.idEv;
                                            break;
                                        }
                                    }
                                }
                                else if (_TStatus.cdRetorno == 2)
                                {
                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv _evtInfoRecEv = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    _evtInfoRecEv = _evtTotalObj.infoRecEv;

                                    Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal _evtInfoTotal = new Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();
                                    _evtInfoTotal = _evtTotalObj.infoTotal;

                                    List<Entidade.AdquirenteAquisicaoProdutoRural> lstAdquirenteAquisicaoProdutoRural = reinf.ListaAdquirenteAquisicaoProdutoRural;
                                    foreach (AdquirenteAquisicaoProdutoRural adquirenteAquisicaoProdutoRural in lstAdquirenteAquisicaoProdutoRural)
                                    {
                                        Entidade.AquisicaoProdutorRural _AquisicaoProdutorRural = adquirenteAquisicaoProdutoRural.ListaAquisicaoProdutorRural.FirstOrDefault(x => x.ID.Equals(_evtInfoRecEv.idEv));
                                        if (_AquisicaoProdutorRural != null)
                                        {
                                            Entidade.Retornos _retEventos = new Retornos();
                                            _retEventos.codRetorno = _TStatus.cdRetorno;
                                            _retEventos.dhProcess = _evtInfoRecEv.dhProcess;
                                            _retEventos.hash = _evtInfoRecEv.hash;
                                            _retEventos.tpEv = _evtInfoRecEv.tpEv;
                                            _retEventos.nrProtEnt = _evtInfoRecEv.nrProtEntr;
                                            _retEventos.XmlEnvio = funcoesXMLHelper.PegarXML(xmlEnvio, _evtInfoRecEv.idEv, "id");
                                            _retEventos.XmlRetEnvio = funcoesXMLHelper.PegarXML(xmlRetorno, _evtInfoRecEv.idEv, "id");
                                            _AquisicaoProdutorRural.retEventos = _retEventos;
                                            _DescRetorno = "@" + _TStatus.descRetorno + ": " + _evtInfoRecEv.idEv;
                                            break;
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
                // A status other than "0" stops processing before Motivo is written. EnviarEvento
                // does not catch this exception type.
                throw new ApplicationException(_Status.descRetorno);
            }
            // Combines the last success description with all accumulated error blocks.
            // EnviarEvento_V1 then tests the result for "SUCESSO" to choose the folder for the
            // response file.
            reinf.Motivo = _DescRetorno + strErrosRetornoEvento;

        }
    }

}
