/*
 * Builds, signs, batches and transmits EFD-Reinf service-provider events (evtServPrest), one per
 * entry in reinf.ListaTomadores, and writes the outcome back onto the same Reinf object.
 * EnviarEvento checks the certificate's expiry and then picks the layout: VersaoLeiaute "2" uses
 * the v2_01_02 schema classes and asynchronous URLs, and any other value uses the v1_05_01
 * classes. Each path builds one event per tomador through a chain of CriarTag/CriarTab builders,
 * serializes it, strips namespaces and signs it. It then wraps all signed events in one lote,
 * saves it to disk, validates and transmits it. The response is parsed per event into a Retornos
 * object on the matching Tomadores, and a combined message is left in reinf.Motivo, whose text
 * decides which folder the response file is saved in.
 */
#region Usings
using Evvavex.Util;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.EFDReinf.UtilReinf.Extensions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;
using RetornoServicoPrestado = Jalritor.EFDReinf.Schemas.v2_01_02.retornoTotalizadorEvento;
using RetornoServicoPrestadoAssincrona = Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono;
using EnvioServicoPrestado = Jalritor.EFDReinf.Schemas.v2_01_02.evtPrestadorServicos;
using EnvioServicoPrestadoAssincrona = Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono;

using RetornoServicoPrestadoV1 = Jalritor.EFDReinf.Schemas.v1_05_01.retornoTotalizadorEvento;
using RetornoServicoPrestadoAssincronaV1 = Jalritor.EFDReinf.Schemas.v1_05_01.retornoLoteEventos;
using EnvioServicoPrestadoV1 = Jalritor.EFDReinf.Schemas.v1_05_01.evtPrestadorServicos;
using EnvioServicoPrestadoAssincronaV1 = Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos;
#endregion

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Classe que representa a prestação de serviço da EFD REINF
    /// </summary>
    public class PrestadorServicos
    {
        /// <summary>
        /// Shared helper used by both send paths for reading event ids, stripping namespaces and
        /// saving files; GerarReinf, GerarReinf_V1 and the response parsers create their own local
        /// XmlHelper instead of using this one.
        /// </summary>
        XmlHelper xmlHelper = new XmlHelper();

        public PrestadorServicos() { }

        /// <summary>
        /// Método que valida os certificados e envia os eventos da EFD REINF
        /// </summary>
        /// <param name="reinf">Eventos da EFD REINF a enviar para receita</param>
        /// <param name="certificado">Certificado</param>
        /// <returns>Retorno dos eventos enviados para receita</returns>
        public Reinf EnviarEvento(Reinf reinf, X509Certificate2 certificado)
        {
            // Expiry is checked before the try block, so an expired certificate throws
            // RegraDeNegocioException straight to the caller instead of being turned into a Motivo
            // message. The expiration string is parsed through ConversorHelper.Date and compared
            // with the local clock.
            if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
            {
                // The message repeats the certificate's expiration string as returned by
                // GetExpirationDateString, not the parsed date.
                throw new RegraDeNegocioException("Certificado Vencido em {0}".ToFormat(certificado.GetExpirationDateString()));
            }

            try
            {

                // Only the exact string "2" selects the v2 layout; any other value, null included
                // (a switch on a null string falls to default), goes through the v1 path.
                switch (reinf.VersaoLeiaute)
                {
                    case "2":
                        EnviarEvento_V2(reinf, certificado);
                        break;
                    default: 
                        EnviarEvento_V1(reinf, certificado);
                        break;
                }

            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures raised while building, sending or polling end here: the
                // message becomes reinf.Motivo prefixed with "Erro:", and every step after the
                // throw, such as saving the response file, is skipped. Other exception types, like
                // the plain Exception raised for a missing event id, are not caught and reach the
                // caller unchanged.
                reinf.Motivo = "Erro:" + ex.Message;    
            }

            // The same instance that came in is returned, now carrying Motivo, XmlEnvio, IdLote
            // and the per-tomador results as far as the run got before finishing or failing.
            return reinf;
        }

        /// <summary>
        /// The order here is: generate and sign every event, assemble the lote, serialize and strip
        /// namespaces, save, validate, transmit, read the transmission response, optionally poll
        /// the protocol, then save the response. Each step reads what an earlier one left on reinf
        /// or in local variables, so reordering changes what gets saved, validated and sent.
        /// </summary>
        private void EnviarEvento_V2(Reinf reinf, X509Certificate2 certificado)
        {
            // Criando os patch dos arquivos e pastas
            Patch_Arquivos path_Arquivo = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // Definindo a URL de envio para API
            String url_envio = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            // Two separate addresses are passed to Transmitir: a base URL chosen from the
            // environment type and the reception endpoint path from
            // RetornaApiURLRecepcaoAssincrono.
            String api_url_envio = WebServiceURL.RetornaApiURLRecepcaoAssincrono();

            // Lista para comportar os Eventos da EFD REINF
            List<XmlDocument> listaReinfXML = new List<XmlDocument>();

            // Sequencial que forma o ID do evento
            Int32 sequencialEvto = 0;


            // The list created here is replaced at once by reinf.ListaTomadores, so the loop works
            // on the caller's own list and the results later written to these Tomadores objects
            // are visible to the caller.
            List<Tomadores> tomador = new List<Tomadores>();
            tomador = reinf.ListaTomadores;


            // Carrega todos os eventos especificado para ser gerado e apenas gera na memória depois serão validados e salvos
            foreach (var item in tomador)
            {

                // The counter is incremented before use, so the first tomador gets 1; GerarReinf
                // receives it, while the event id itself is taken from tomador.ID.
                ++sequencialEvto;
                // Gera o evento solicitado
                XmlDocument vReinfXML = GerarReinf(reinf, item, sequencialEvto);

                #region Assinatura XML
                // Each event is signed on its own before batching; the signer is given the element
                // name evtServPrest, the same name used below to read the event id back.
                XmlDocument xmlReinf = AssinarXML.AssinarXml(vReinfXML, "evtServPrest", certificado);
                #endregion

                // Signed documents are kept in tomador order, and that order carries into the
                // batch array.
                listaReinfXML.Add(xmlReinf);
            }

            #region Montagem Lote de eventos
            // Batch root that ends up holding the contributor identification and every signed
            // event; it is what gets serialized, saved and transmitted.
            EnvioServicoPrestadoAssincrona.Reinf eSocial = new EnvioServicoPrestadoAssincrona.Reinf();

            // Tag Identificador do contribuinte
            EnvioServicoPrestadoAssincrona.TIdeContribuinte ideContribuinte = new EnvioServicoPrestadoAssincrona.TIdeContribuinte();
            // The contributor identity comes from the same reinf fields that
            // CriarTag_ReinfEvtServPrestIdeContri puts inside each event, so the batch header and
            // its events name the same contributor.
            ideContribuinte.nrInsc = reinf.Contribuinte_nrInscricao;
            ideContribuinte.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);

            // Tag EnvioLoteEventos
            EnvioServicoPrestadoAssincrona.ReinfEnvioLoteEventos loteEventos = new EnvioServicoPrestadoAssincrona.ReinfEnvioLoteEventos();
            loteEventos.ideContribuinte = ideContribuinte;

            // Container for the events array; it is attached to loteEventos only after the loop
            // has filled the list.
            EnvioServicoPrestadoAssincrona.ReinfEnvioLoteEventosEventos eventos = new EnvioServicoPrestadoAssincrona.ReinfEnvioLoteEventosEventos();

            IList<EnvioServicoPrestadoAssincrona.TArquivoReinf> listaEventos = new List<EnvioServicoPrestadoAssincrona.TArquivoReinf>();
            // The instance created here is replaced on each pass of the loop, so every batch entry
            // gets its own TArquivoReinf and array entries are never shared.
            EnvioServicoPrestadoAssincrona.TArquivoReinf evento = new EnvioServicoPrestadoAssincrona.TArquivoReinf();
            foreach (var xmlReinf in listaReinfXML)
            {
                evento = new EnvioServicoPrestadoAssincrona.TArquivoReinf();
                // The signed document's root element is embedded as the entry's content, so the
                // signature travels with the event inside the batch.
                evento.Any = xmlReinf.DocumentElement;

                // The batch entry's Id is read from the id attribute of evtServPrest. A document
                // without that element throws a plain Exception, which EnviarEvento does not
                // catch, so the whole send stops before anything is saved or transmitted.
                if (xmlReinf.GetElementsByTagName("evtServPrest").Count > 0)
                {
                    evento.Id = this.xmlHelper.PegarIDXML(xmlReinf, "id", "evtServPrest");
                }
                else
                {
                    throw new Exception("Não encontrado id do XML, quando adicionado ao lote!");
                }


                listaEventos.Add(evento);
            }

            // The array keeps the list order, so the nth batch entry belongs to the nth tomador of
            // reinf.ListaTomadores.
            eventos.evento = listaEventos.ToArray();
            loteEventos.eventos = eventos;
            eSocial.envioLoteEventos = loteEventos;
            #endregion

            // Serializar a classe gerada através do XSD
            XmlDocument xmlDocument = Evvavex.Serialization.Xml.XmlHelper.Serialize(eSocial, null);

            // Pega o XML Serializado e envia para o método para remover o NameSpace do XML
            XmlDocument xmlEnvio = xmlDocument;
            // xmlEnvio is the same object as xmlDocument; LoadXml replaces its content with the
            // namespace-free text returned by RemoverNameSpaceXML, so saving, validation and
            // transmission all work on the stripped batch.
            xmlEnvio.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlEnvio));

            // Salvar em HD
            reinf.XmlEnvio = this.xmlHelper.SalvarXML(xmlEnvio, path_Arquivo.Reinf_Envio, this.xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2020_env), reinf);

            // Validar
            ValidarXml.ValidarXMLEnvioLoteTomador(xmlEnvio);

            // Transmissão do XML
            var transmissao = new Transmissao();

            // Sends the stripped batch with the certificate to the base URL plus reception
            // endpoint. The batch was already saved and its location stored in reinf.XmlEnvio, so
            // that file exists even if this call fails. The response document returned here is the
            // one parsed next and saved at the end.
            var xmlRetorno = transmissao.Transmitir(xmlEnvio, certificado, url_envio, api_url_envio);

            // Processar Retorno
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, xmlRetorno);

            // Status queries are made only when the response handling left a non-blank protocol
            // number on reinf; without one, the send ends after the transmission response.
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                this.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
            }

            // Salvar retorno
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                // When Motivo contains "SUCESSO" the transmission response goes to
                // Reinf_EnvioRetorno and its saved location is kept in reinf.XmlRetEnvio. Motivo
                // at this point was written by the last step that set it, which after polling is
                // the status-query parser. The saved document is the transmission response, not a
                // status-query response.
                reinf.XmlRetEnvio = this.xmlHelper.SalvarXML(xmlRetorno, path_Arquivo.Reinf_EnvioRetorno, this.xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2020_env_ret));
            }
            else
            {
                // Any other Motivo sends the same response to the error folder under the same
                // IdLote-based name with the ev2020_env_ret prefix, and XmlRetEnvio is left as it
                // was.
                this.xmlHelper.SalvarXML(xmlRetorno, path_Arquivo.Reinf_EnvioRetornoErros, this.xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2020_env_ret));
            }
        }

        /// <summary>
        /// Gera o evento da EFD REINF
        /// </summary>
        /// <param name="reinf">Lista Evemtos da EFD REINF</param>
        /// <returns>Retorna XML do Evento</returns>
        private XmlDocument GerarReinf(Reinf reinf, Tomadores tomador, int sequencialEvto)
        {
            // Builds one evtServPrest event for a single tomador from the reinf header fields and
            // that tomador's documents, then serializes it and strips namespaces so the result is
            // ready for signing.
            EnvioServicoPrestado.Reinf reinfEvt = new EnvioServicoPrestado.Reinf();

            EnvioServicoPrestado.ReinfEvtServPrest reinfEvtServPrest = new EnvioServicoPrestado.ReinfEvtServPrest();
            // The event id is tomador.ID as text. The batch entry reads this attribute back, and
            // both response parsers find the tomador by comparing ID with the returned idEv using
            // FirstOrDefault, so if two tomadores share an ID, results for both land on the first.
            reinfEvtServPrest.id = tomador.ID.ToString();

            // When the caller left IdLote empty it takes the first tomador's ID, and later calls
            // see it filled, so the batch and response file names use that first ID. Example:
            // tomadores with IDs 7 and 8 and no IdLote give IdLote "7".
            if (string.IsNullOrEmpty(reinf.IdLote)) reinf.IdLote = tomador.ID.ToString();

            // The three parts of the event come from separate builders: ideEvento from reinf plus
            // the tomador's receipt number, ideContri from reinf only, and infoServPrest from the
            // establishment fields plus the tomador.
            reinfEvtServPrest.ideEvento = CriarTag_ReinfEvtServPrestIdeEvento(reinf, tomador);
            reinfEvtServPrest.ideContri = CriarTag_ReinfEvtServPrestIdeContri(reinf);
            reinfEvtServPrest.infoServPrest = CriarTag_ReinfEvtServTomInfoServTom(reinf, tomador);

            reinfEvt.evtServPrest = reinfEvtServPrest;

            // Serializar a classe gerada através do XSD
            XmlDocument xmlDocument = Evvavex.Serialization.Xml.XmlHelper.Serialize(reinfEvt, null);

            // Pega o XML Serializado e envia para o método para remover o NameSpace do XML
            XmlHelper xmlHelper = new XmlHelper();
            // The serialized document is reloaded from the string RemoverNameSpaceXML returns, so
            // the document handed back for signing is the namespace-free version.
            xmlDocument.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocument));

            return xmlDocument;
        }

        #region Cria TAG ReinfEvtServPrestIdeEvento
        /// <summary>
        /// Cria o ReinfEvtServPrestIdeEvento
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestIdeEvento</returns>
        private EnvioServicoPrestado.ReinfEvtServPrestIdeEvento CriarTag_ReinfEvtServPrestIdeEvento(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestado.ReinfEvtServPrestIdeEvento ideEvento = new EnvioServicoPrestado.ReinfEvtServPrestIdeEvento();

            ideEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            // The receipt number of the event being corrected is written only for a retification;
            // for any other indicator nrRecibo keeps its default. It is read from the tomador, so
            // each event in one batch can carry its own receipt.
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao) ideEvento.nrRecibo = tomador.Evento_numeroRecibo;
            // perApur and verProc are copied without conversion, so they must already be in the
            // form the schema expects when they reach this method.
            ideEvento.perApur = reinf.Evento_periodoApuracao;
            // indRetif, tpAmb and procEmi are converted with ConversorHelper.Byte before
            // assignment to the v2 class.
            ideEvento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso;

            return ideEvento;
        }
        #endregion

        #region Cria TAG ReinfEvtServPrestIdeContri
        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestIdeContri 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestIdeContri</returns>
        private EnvioServicoPrestado.ReinfEvtServPrestIdeContri CriarTag_ReinfEvtServPrestIdeContri(Reinf reinf)
        {
            EnvioServicoPrestado.ReinfEvtServPrestIdeContri ideContri = new EnvioServicoPrestado.ReinfEvtServPrestIdeContri();

            // Same contributor fields as the batch header built in EnviarEvento_V2.
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;

            return ideContri;
        }
        #endregion

        #region Cria TAG ReinfEvtServPrestInfoServPrest
        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestInfoServPrest 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestInfoServPrest</returns>
        private EnvioServicoPrestado.ReinfEvtServPrestInfoServPrest CriarTag_ReinfEvtServTomInfoServTom(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestado.ReinfEvtServPrestInfoServPrest infoServPrest = new EnvioServicoPrestado.ReinfEvtServPrestInfoServPrest();
            // infoServPrest only wraps the establishment block; all of its content comes from the
            // establishment builder.
            infoServPrest.ideEstabPrest = CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra(reinf, tomador);

            return infoServPrest;
        }

        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestInfoServPrestIdeEstabPrest 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestInfoServPrestIdeEstabPrest</returns>
        private EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrest CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrest ideEstabObra = new EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrest();

            // The establishment inscription comes from reinf, not from the tomador, so every event
            // in a batch names the same establishment and only the tomador part differs.
            ideEstabObra.tpInscEstabPrest = ConversorHelper.Byte(reinf.Prestador_tipoInscricaoEstabelecimento);
            ideEstabObra.nrInscEstabPrest = reinf.Prestador_nrInscricaoEstabelecimento.ToString();


            // The tomador block, with totals and documents, is nested under the establishment.
            ideEstabObra.ideTomador = CriarTag_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador(reinf, tomador);

            return ideEstabObra;
        }

        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador</returns>
        private EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador CriarTag_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador ideEstabObra = new EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador();

            // The inscription type goes through ConversorHelper.Byte and the number through
            // ToString, whatever its stored type.
            ideEstabObra.tpInscTomador = ConversorHelper.Byte(tomador.tipoInscricaoTomador);
            ideEstabObra.nrInscTomador = tomador.nrInscricaoTomador.ToString();
            // The six totals are taken from the tomador as given; nothing here checks them against
            // the documents below. Each uses ValorDecimalToString with the same 2 and ','
            // arguments as the per-document and per-service values, so changing one call alone
            // would mix number formats within one event.
            ideEstabObra.vlrTotalBruto = FormatHelper.ValorDecimalToString(tomador.vlrTotalBruto, 2, ',').ToString();
            ideEstabObra.vlrTotalBaseRet = FormatHelper.ValorDecimalToString(tomador.vlrTotalBaseRetencao, 2, ',').ToString();
            ideEstabObra.vlrTotalRetPrinc = FormatHelper.ValorDecimalToString(tomador.vlrTotalRetencaoPrincipal, 2, ',').ToString();
            ideEstabObra.vlrTotalRetAdic = FormatHelper.ValorDecimalToString(tomador.vlrTotalRetencaoAdicional, 2, ',').ToString();
            ideEstabObra.vlrTotalNRetPrinc = FormatHelper.ValorDecimalToString(tomador.vlrTotalNaoRetencaoPrincipal, 2, ',').ToString();
            ideEstabObra.vlrTotalNRetAdic = FormatHelper.ValorDecimalToString(tomador.vlrTotalNaoRetencaoAdicional, 2, ',').ToString();
           
            // nfs gets one entry per document in tomador.ListaDocumentos, in list order; an empty
            // list gives an empty array.
            ideEstabObra.nfs = CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs (tomador) ;

            return ideEstabObra;
        }

        /// <summary>
        /// Cria o Array do TAG de ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs 
        /// </summary>
        /// <param name="tomador">Tomador</param>
        /// <returns>Retorna o Array do ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs</returns>
        private EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs[] CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs(Tomadores tomador)
        {
            List <EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs> lista = new List<EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs>();
            EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs nfs = new EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs();
            foreach (var doc in tomador.ListaDocumentos)
            {
                // A fresh object is created per document, so each array element is distinct.
                nfs = new EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs();

                nfs.serie = doc.serie;
                nfs.numDocto = doc.numeroDocumento;
                // Series, number and issue date are copied unchanged; the date is passed in
                // whatever form Documentos holds it.
                nfs.dtEmissaoNF = doc.dataEmissaoNF;
                nfs.vlrBruto = FormatHelper.ValorDecimalToString(doc.vlrBruto, 2, ',');
                // obs is set only for a non-empty observation; otherwise it keeps its default.
                if (!string.IsNullOrEmpty(doc.obs)) nfs.obs = doc.obs;

                // Each document carries its own service-type breakdown, built from its
                // ListaDocumentosServicos.
                nfs.infoTpServ = CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ(doc);

                lista.Add(nfs);
            }


            return lista.ToArray();
        }

        /// <summary>
        /// Cria o Array do TAG ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ 
        /// </summary>
        /// <param name="Documentos">Documentos</param>
        /// <returns>Retorna o Array do ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ</returns>
        private EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ[] CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ(Documentos doc)
        {
            // One infoTpServ entry is made per DocumentosServicos item, in list order; an empty
            // list gives an empty array.
            List<EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ> lista = new List<EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ>();

            EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ servico = new EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ();
            foreach (DocumentosServicos docServ in doc.ListaDocumentosServicos)
            {
                // A new object per service keeps each array element separate.
                servico = new EnvioServicoPrestado.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ();
               
                // In the custom numeric format "100000000" the leading 1 is a literal and the
                // eight 0s are zero-padding digit placeholders. Example: tipoServico 12 becomes
                // "100000012" and 5 becomes "100000005"; a value with more than eight digits makes
                // the string longer than nine characters.
                servico.tpServico = string.Format("{0:100000000}", ConversorHelper.Int(docServ.tipoServico));
                // The nine service amounts are formatted with the same two-decimal, ',' call as
                // the tomador totals; no amount is derived or summed here.
                servico.vlrBaseRet = FormatHelper.ValorDecimalToString(docServ.vlrBaseRetencao, 2, ',');
                servico.vlrRetencao = FormatHelper.ValorDecimalToString(docServ.vlrRetencao, 2, ',');
                servico.vlrRetSub = FormatHelper.ValorDecimalToString(docServ.vlrRetencaoSub, 2, ',');
                servico.vlrNRetPrinc = FormatHelper.ValorDecimalToString(docServ.vlrNaoRetencaoPrincipal, 2, ',');
                servico.vlrServicos15 = FormatHelper.ValorDecimalToString(docServ.vlrServicos15, 2, ',');
                servico.vlrServicos20 = FormatHelper.ValorDecimalToString(docServ.vlrServicos20, 2, ',');
                servico.vlrServicos25 = FormatHelper.ValorDecimalToString(docServ.vlrServicos25, 2, ',');
                servico.vlrAdicional = FormatHelper.ValorDecimalToString(docServ.vlrAdicional, 2, ',');
                servico.vlrNRetAdic = FormatHelper.ValorDecimalToString(docServ.vlrNaoRetencaoAdicional, 2, ',');
                

                lista.Add(servico);
            }

            return lista.ToArray();
        }

        #endregion

        #region Processar Retorno Envio Lote

        /// <summary>
        /// Parses one status-query response for the v2 asynchronous batch, writes a Retornos on
        /// each matching tomador, builds reinf.Motivo and returns the batch cdResposta, which
        /// ConsultarProcessamentoProtocolo uses to decide whether to query again.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            // An empty response throws a RegraDeNegocioException, which leaves the polling loop
            // and is turned into Motivo by EnviarEvento.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            string retornoMensagem = "";
            string retornoMensagemErro = "";
            XmlHelper xmlHelper = new XmlHelper();

            // Serializar a classe gerada através do XSD
            RetornoServicoPrestadoAssincrona.Reinf eSocialC = Evvavex.Serialization.Xml.XmlHelper.Deserialize<RetornoServicoPrestadoAssincrona.Reinf>(xmlRetorno);

            RetornoServicoPrestadoAssincrona.ReinfRetornoLoteEventosAssincrono RetEnvioLoteServPrestador = new RetornoServicoPrestadoAssincrona.ReinfRetornoLoteEventosAssincrono();
            RetEnvioLoteServPrestador = eSocialC.retornoLoteEventosAssincrono;

            RetornoServicoPrestadoAssincrona.TStatus status = new RetornoServicoPrestadoAssincrona.TStatus();
            status = RetEnvioLoteServPrestador.status;

            //Variáveis de leitura de parâmetros da N.F.
            string msgStatus = string.Empty;
            string msgPrestadorMotivo = string.Empty;

            // Per-event results are read only when cdResposta, after conversion, is 2 or 3; any
            // other code goes to the else branch, which either throws or reports a pending batch.
            if (ConversorHelper.Int(status.cdResposta).ToString().Equals("2") || ConversorHelper.Int(status.cdResposta).ToString().Equals("3"))
            {
                // A response without retornoEventos leaves both message strings empty, so Motivo
                // is set to an empty string and the returned 2 or 3 ends the polling.
                if (eSocialC.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    var listaEventos = new RetornoServicoPrestadoAssincrona.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    listaEventos = RetEnvioLoteServPrestador.retornoEventos;

                    if (listaEventos.evento.Count() > 0)
                    {
                        foreach (var item in listaEventos.evento)
                        {
                            // Each event's result arrives as an embedded element; it is copied
                            // into its own XmlDocument so it can be deserialized with the v2
                            // totalizer schema.
                            XmlElement xmlRetornoSI = item.retornoEvento;
                            XmlDocument xmlRetornoSIDocument = new XmlDocument();
                            xmlRetornoSIDocument.LoadXml(xmlRetornoSI.OuterXml);

                            // Only results containing an evtTotal element are read; others are
                            // passed over without touching Motivo or any tomador.
                            if (xmlRetornoSIDocument.GetElementsByTagName("evtTotal").Count > 0)
                            {

                                RetornoServicoPrestado.Reinf retornoServicoPrestadoReinf = Evvavex.Serialization.Xml.XmlHelper.Deserialize<RetornoServicoPrestado.Reinf>(xmlRetornoSIDocument);

                                RetornoServicoPrestado.ReinfEvtTotal retornoServicoPrestadoEvtTotal = new RetornoServicoPrestado.ReinfEvtTotal();
                                retornoServicoPrestadoEvtTotal = retornoServicoPrestadoReinf.evtTotal;

                                RetornoServicoPrestado.ReinfEvtTotalIdeRecRetorno retornoServicoPrestadoideRecRetorno = new RetornoServicoPrestado.ReinfEvtTotalIdeRecRetorno();
                                retornoServicoPrestadoideRecRetorno = retornoServicoPrestadoEvtTotal.ideRecRetorno;

                                RetornoServicoPrestado.ReinfEvtTotalIdeRecRetornoIdeStatus retornoServicoPrestadoideStatus = new RetornoServicoPrestado.ReinfEvtTotalIdeRecRetornoIdeStatus();
                                retornoServicoPrestadoideStatus = retornoServicoPrestadoideRecRetorno.ideStatus;

                                RetornoServicoPrestado.ReinfEvtTotalInfoRecEv evtInfoRecEv = new RetornoServicoPrestado.ReinfEvtTotalInfoRecEv();
                                evtInfoRecEv = retornoServicoPrestadoEvtTotal.infoRecEv;

                                // The returned idEv is matched against tomador.ID, the same value
                                // GerarReinf used as the event id; a result whose idEv matches no
                                // tomador is skipped by the continue below.
                                Tomadores tomadores = reinf.ListaTomadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                if (tomadores == null)
                                {
                                    continue;
                                }

                                // cdRetorno 1: every occurrence becomes "codResp-dscResp" and the
                                // joined text is appended to retornoMensagemErro. Errors
                                // accumulate across events, unlike retornoMensagem, which each
                                // cdRetorno 0 or 2 result overwrites.
                                if (retornoServicoPrestadoideStatus.cdRetorno == 1)
                                {
                                    List<RetornoServicoPrestado.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs> listaReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs = new List<RetornoServicoPrestado.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                    listaReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs = retornoServicoPrestadoideStatus.regOcorrs.ToList();

                                    string retornoMensagemEvento = "";
                                    foreach (var tRegistroOcorrencias in listaReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(retornoMensagem)) retornoMensagemEvento += "\n";
                                        retornoMensagemEvento += "{0}-{1}".ToFormat(tRegistroOcorrencias.codResp, tRegistroOcorrencias.dscResp);
                                       
                                    }

                                    // The prefix uses the batch entry's Id. Example: if the first
                                    // event read, with entry Id A, has one occurrence with code 10
                                    // and description X, retornoMensagemErro becomes "@Erro:A\n
                                    // 10-X".
                                    if (retornoMensagemEvento.Length > 0) retornoMensagemErro = retornoMensagemErro + "@Erro:" + item.Id.ToString() + "\n " + retornoMensagemEvento;

                                    if (tomadores != null)
                                    {
                                        Retornos retornos = new Retornos();
                                        // The error result keeps only the code, the event type and
                                        // the two XML fragments; no processing time, hash or
                                        // receipt is recorded.
                                        retornos.codRetorno = retornoServicoPrestadoideStatus.cdRetorno;
                                        retornos.tpEv = evtInfoRecEv.tpEv;

                                        // The envio and response fragments for this event are
                                        // located by matching idEv against the "Id" attribute; the
                                        // v1 parser uses lower-case "id".
                                        retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                        retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

                                        tomadores.retEventos = retornos;
                                    }

                                }
                                else if (retornoServicoPrestadoideStatus.cdRetorno == 0)
                                {
                                    // cdRetorno 0 records the processing time, hash and
                                    // nrRecArqBase, all taken from infoRecEv.
                                    if (tomadores != null)
                                    {
                                        Retornos retornos = new Retornos();
                                        retornos.codRetorno = retornoServicoPrestadoideStatus.cdRetorno;
                                        retornos.dhProcess = evtInfoRecEv.dhProcess;
                                        retornos.hash = evtInfoRecEv.hash;
                                        retornos.tpEv = evtInfoRecEv.tpEv;
                                        retornos.nrRecArqBase = evtInfoRecEv.nrRecArqBase;

                                        retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                        retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

                                        tomadores.retEventos = retornos;

                                        // retornoMensagem is replaced, not appended, so after
                                        // several accepted events only the last one's "@" +
                                        // descRetorno + ": " + idEv text remains.
                                        retornoMensagem = "@"+ retornoServicoPrestadoideStatus.descRetorno+": " + evtInfoRecEv.idEv;
                                    }
                                }
                                else if (retornoServicoPrestadoideStatus.cdRetorno == 2)
                                {
                                    // cdRetorno 2 takes descRetorno first; the block below then
                                    // builds the same "@desc: idEv" form as cdRetorno 0.
                                    retornoMensagem = retornoServicoPrestadoideStatus.descRetorno;
                                    RetornoServicoPrestado.ReinfEvtTotalInfoTotal evtInfoTotal = new RetornoServicoPrestado.ReinfEvtTotalInfoTotal();
                                    evtInfoTotal = retornoServicoPrestadoEvtTotal.infoTotal;

                                    if (tomadores != null)
                                    {
                                        Retornos retornos = new Retornos();
                                        retornos.codRetorno = retornoServicoPrestadoideStatus.cdRetorno;
                                        retornos.dhProcess = evtInfoRecEv.dhProcess;
                                        retornos.hash = evtInfoRecEv.hash;
                                        retornos.tpEv = evtInfoRecEv.tpEv;
                                        // For cdRetorno 2 the result keeps the entry protocol
                                        // number nrProtEntr instead of nrRecArqBase.
                                        retornos.nrProtEnt = evtInfoRecEv.nrProtEntr;

                                        // Salva o XML de ENVIO e RETORNO
                                        retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                        retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

                                        tomadores.retEventos = retornos;
                                        retornoMensagem = "@" + retornoServicoPrestadoideStatus.descRetorno + ": "+ evtInfoRecEv.idEv;
                                    }
                                }
                            }
                        }
                    }
                }               

            }else{

                // For any code other than 2 or 3, a present occurrence list turns its first entry
                // into a "codigo-descricao" RegraDeNegocioException, ending the polling and the
                // send.
                if (status.ocorrencias != null )
                {
                    var ocorrencias = status.ocorrencias;

                    throw new RegraDeNegocioException("{0}-{1}".ToFormat(ocorrencias[0].codigo, ocorrencias[0].descricao));
                }


                // Without occurrences the code and description are formatted together; e.g. code 1
                // with description D gives "Erro: 1-D".
                retornoMensagem = "Erro: {0}-{1}".ToFormat(status.cdResposta, status.descResposta);

                // Code 1 returns normally with that text left as Motivo so the polling can query
                // again; any other code throws it.
                if (status.cdResposta != 1)
                {
                    throw new RegraDeNegocioException(retornoMensagem);
                }
            }

            // Motivo is the last cdRetorno 0 or 2 message followed by every accumulated error
            // text. Example: a batch whose only event A is accepted gives "@" + descRetorno + ":
            // A".
            reinf.Motivo = retornoMensagem + retornoMensagemErro;
            // The returned code drives the polling loop: 1 means query again, anything else stops
            // it.
            return status.cdResposta;
        }

        /// <summary>
        /// Queries the batch status by protocol up to three times, waiting 3 seconds before each
        /// query, and stops after the first answer whose cdResposta is not 1. Each response is
        /// parsed immediately, so reinf.Motivo and the tomadores reflect the last query made.
        /// Example: answers 1, 1, 2 take three queries and about 9 seconds of waiting; three
        /// answers of 1 end the loop with Motivo holding the "Erro: 1-..." text. Both send paths
        /// call it.
        /// </summary>
        public void ConsultarProcessamentoProtocolo (ref Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            String url_envio = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            // The query endpoint is built from the protocol number, so reinf.ProtocoloEnvioLote
            // must be set before this method is called.
            String api_url_envio = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            for (int i = 1; i <= 3; i++)
            {

                // The wait comes before every query, including the first, so the first query is
                // made at least 3 seconds after transmission.
                Thread.Sleep(3000);

                Transmissao transmissao = new Transmissao();
                // A new Transmissao is used for each query; the same base URL and query endpoint
                // are reused on every attempt.
                var xmlRetorno = transmissao.ConsultarProtocoloLote(certificado, url_envio, api_url_envio);

                // A RegraDeNegocioException thrown by the parser leaves this loop and the calling
                // send path at once, skipping any remaining attempts.
                int cdResposta = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, xmlRetorno);

                // Consulta novamente apenas enquanto o retorno for 1
                if (cdResposta != 1) break;
            }
        }

        #endregion



        #region V1

        /// <summary>
        /// Follows the same order as EnviarEvento_V2, with these differences: the URL comes from
        /// DefineURL(reinf), the batch has no contributor header, the events use the v1_05_01
        /// classes, and the transmission response is parsed by ProcessarRetorno_V1.
        /// </summary>
        private void EnviarEvento_V1(Reinf reinf, X509Certificate2 certificado)
        {
            // Criando os patch dos arquivos e pastas
            Patch_Arquivos path_Arquivo = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);

            // Definindo a URL de envio para API
            String url_envio = WebServiceURL.DefineURL(reinf);

            // Lista para comportar os Eventos da EFD REINF
            List<XmlDocument> listaReinfXML = new List<XmlDocument>();

            // Sequencial que forma o ID do evento
            Int32 sequencialEvto = 0;


            List<Tomadores> tomador = new List<Tomadores>();
            // As in v2, the loop works on the caller's own list, so results written to these
            // Tomadores are visible to the caller.
            tomador = reinf.ListaTomadores;


            // Carrega todos os eventos especificado para ser gerado e apenas gera na memória depois serão validados e salvos
            foreach (var item in tomador)
            {

                ++sequencialEvto;
                // Gera o evento solicitado
                XmlDocument vReinfXML = GerarReinf_V1(reinf, item, sequencialEvto);

                #region Assinatura XML
                // Each v1 event is signed on its own under the same element name that is used
                // below to read its id.
                XmlDocument xmlReinf = AssinarXML.AssinarXml(vReinfXML, "evtServPrest", certificado);
                #endregion

                listaReinfXML.Add(xmlReinf);
            }

            #region Montagem Lote de eventos
            // Unlike v2, the v1 batch carries only loteEventos with the events; there is no
            // contributor identification at batch level.
            EnvioServicoPrestadoAssincronaV1.Reinf eSocial = new EnvioServicoPrestadoAssincronaV1.Reinf();

            // Tag EnvioLoteEventos
            EnvioServicoPrestadoAssincronaV1.ReinfLoteEventos loteEventos = new EnvioServicoPrestadoAssincronaV1.ReinfLoteEventos();

            IList<EnvioServicoPrestadoAssincronaV1.TArquivoeReinf> listaEventos = new List<EnvioServicoPrestadoAssincronaV1.TArquivoeReinf>();
            EnvioServicoPrestadoAssincronaV1.TArquivoeReinf evento = new EnvioServicoPrestadoAssincronaV1.TArquivoeReinf();
            foreach (var xmlReinf in listaReinfXML)
            {
                // A fresh entry per signed document keeps the array elements distinct.
                evento = new EnvioServicoPrestadoAssincronaV1.TArquivoeReinf();
                evento.Any = xmlReinf.DocumentElement;

                // Same id rule as in v2, but the v1 entry stores it in lower-case id; a missing
                // evtServPrest throws a plain Exception that EnviarEvento does not catch.
                if (xmlReinf.GetElementsByTagName("evtServPrest").Count > 0)
                {
                    evento.id = this.xmlHelper.PegarIDXML(xmlReinf, "id", "evtServPrest");
                }
                else
                {
                    throw new Exception("Não encontrado id do XML, quando adicionado ao lote!");
                }


                listaEventos.Add(evento);
            }

            // Entries stay in tomador order.
            loteEventos.evento = listaEventos.ToArray();
            eSocial.loteEventos = loteEventos ;
            #endregion

            // Serializar a classe gerada através do XSD
            XmlDocument xmlDocument = Evvavex.Serialization.Xml.XmlHelper.Serialize(eSocial, null);

            // Pega o XML Serializado e envia para o método para remover o NameSpace do XML
            XmlDocument xmlEnvio = xmlDocument;
            // xmlEnvio and xmlDocument are one object, so saving, validation and transmission all
            // see the namespace-free batch.
            xmlEnvio.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlEnvio));

            // Salvar em HD
            reinf.XmlEnvio = this.xmlHelper.SalvarXML(xmlEnvio, path_Arquivo.Reinf_Envio, this.xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2020_env), reinf);

            // Validar
            ValidarXml.ValidarXMLEnvioLoteTomador(xmlEnvio);

            // Transmissão do XML
            var transmissao = new Transmissao();

            
            // The v1 transmission takes the single URL built by DefineURL.
            var xmlRetorno = transmissao.Transmitir(xmlEnvio, certificado, url_envio);

            // Processar Retorno
            this.ProcessarRetorno_V1(reinf, xmlEnvio, xmlRetorno);

            // The shared polling method is reused here, and it parses responses with the v2
            // asynchronous schema; it runs only if ProtocoloEnvioLote is non-blank at this point.
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                this.ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlEnvio);
            }

            // Salvar retorno
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                // A Motivo containing "SUCESSO" stores the response in Reinf_EnvioRetorno and
                // keeps its location in reinf.XmlRetEnvio.
                reinf.XmlRetEnvio = this.xmlHelper.SalvarXML(xmlRetorno, path_Arquivo.Reinf_EnvioRetorno, this.xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2020_env_ret));
            }
            else
            {
                // Otherwise the response goes to the error folder under the same name, and
                // XmlRetEnvio is left as it was.
                this.xmlHelper.SalvarXML(xmlRetorno, path_Arquivo.Reinf_EnvioRetornoErros, this.xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev2020_env_ret));
            }
        }

        /// <summary>
        /// Gera o evento da EFD REINF
        /// </summary>
        /// <param name="reinf">Lista Evemtos da EFD REINF</param>
        /// <returns>Retorna XML do Evento</returns>
        private XmlDocument GerarReinf_V1(Reinf reinf, Tomadores tomador, int sequencialEvto)
        {
            // Same construction as GerarReinf with the v1 classes: the event id is tomador.ID, and
            // IdLote is taken from the first tomador when empty.
            EnvioServicoPrestadoV1.Reinf reinfEvt = new EnvioServicoPrestadoV1.Reinf();

            EnvioServicoPrestadoV1.ReinfEvtServPrest reinfEvtServPrest = new EnvioServicoPrestadoV1.ReinfEvtServPrest();
            reinfEvtServPrest.id = tomador.ID.ToString();

            if (string.IsNullOrEmpty(reinf.IdLote)) reinf.IdLote = tomador.ID.ToString();

            reinfEvtServPrest.ideEvento = CriarTag_ReinfEvtServPrestIdeEvento_V1(reinf, tomador);
            reinfEvtServPrest.ideContri = CriarTag_ReinfEvtServPrestIdeContri_V1(reinf);
            reinfEvtServPrest.infoServPrest = CriarTag_ReinfEvtServTomInfoServTom_V1(reinf, tomador);

            reinfEvt.evtServPrest = reinfEvtServPrest;

            // Serializar a classe gerada através do XSD
            XmlDocument xmlDocument = Evvavex.Serialization.Xml.XmlHelper.Serialize(reinfEvt, null);

            // Pega o XML Serializado e envia para o método para remover o NameSpace do XML
            XmlHelper xmlHelper = new XmlHelper();
            xmlDocument.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlDocument));

            return xmlDocument;
        }

        #region Cria TAG ReinfEvtServPrestIdeEvento
        /// <summary>
        /// Cria o ReinfEvtServPrestIdeEvento
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestIdeEvento</returns>
        private EnvioServicoPrestadoV1.ReinfEvtServPrestIdeEvento CriarTag_ReinfEvtServPrestIdeEvento_V1(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestadoV1.ReinfEvtServPrestIdeEvento ideEvento = new EnvioServicoPrestadoV1.ReinfEvtServPrestIdeEvento();

            ideEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
            // As in v2, nrRecibo is filled only for a retification and comes from the tomador.
            if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao) ideEvento.nrRecibo = tomador.Evento_numeroRecibo;
            ideEvento.perApur = reinf.Evento_periodoApuracao;
            // tpAmb is assigned through Convert.ToUInt32 here, whereas v2 uses
            // ConversorHelper.Byte for the same field.
            ideEvento.tpAmb = Convert.ToUInt32 (reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso;

            return ideEvento;
        }
        #endregion

        #region Cria TAG ReinfEvtServPrestIdeContri
        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestIdeContri 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestIdeContri</returns>
        private EnvioServicoPrestadoV1.ReinfEvtServPrestIdeContri CriarTag_ReinfEvtServPrestIdeContri_V1(Reinf reinf)
        {
            EnvioServicoPrestadoV1.ReinfEvtServPrestIdeContri ideContri = new EnvioServicoPrestadoV1.ReinfEvtServPrestIdeContri();

            // Same contributor fields as in every other event of the batch.
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;

            return ideContri;
        }
        #endregion

        #region Cria TAG ReinfEvtServPrestInfoServPrest
        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestInfoServPrest 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestInfoServPrest</returns>
        private EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrest CriarTag_ReinfEvtServTomInfoServTom_V1(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrest infoServPrest = new EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrest();
            infoServPrest.ideEstabPrest = CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra_V1(reinf, tomador);

            return infoServPrest;
        }

        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestInfoServPrestIdeEstabPrest 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestInfoServPrestIdeEstabPrest</returns>
        private EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrest CriarTag_ReinfEvtServTomInfoServTomIdeEstabObra_V1(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrest ideEstabObra = new EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrest();

            // The establishment inscription comes from reinf, so only the tomador part differs
            // between events.
            ideEstabObra.tpInscEstabPrest = ConversorHelper.Byte(reinf.Prestador_tipoInscricaoEstabelecimento);
            ideEstabObra.nrInscEstabPrest = reinf.Prestador_nrInscricaoEstabelecimento.ToString();


            ideEstabObra.ideTomador = CriarTag_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador_V1(reinf, tomador);

            return ideEstabObra;
        }

        /// <summary>
        /// Cria o TAG de ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador 
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <returns>Retorna o ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador</returns>
        private EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador CriarTag_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador_V1(Reinf reinf, Tomadores tomador)
        {
            EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador ideEstabObra = new EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador();

            ideEstabObra.tpInscTomador = ConversorHelper.Byte(tomador.tipoInscricaoTomador);
            ideEstabObra.nrInscTomador = tomador.nrInscricaoTomador.ToString();
            // Totals are copied from the tomador with the same two-decimal, ',' formatting as v2,
            // without any check against the documents.
            ideEstabObra.vlrTotalBruto = FormatHelper.ValorDecimalToString(tomador.vlrTotalBruto, 2, ',').ToString();
            ideEstabObra.vlrTotalBaseRet = FormatHelper.ValorDecimalToString(tomador.vlrTotalBaseRetencao, 2, ',').ToString();
            ideEstabObra.vlrTotalRetPrinc = FormatHelper.ValorDecimalToString(tomador.vlrTotalRetencaoPrincipal, 2, ',').ToString();
            ideEstabObra.vlrTotalRetAdic = FormatHelper.ValorDecimalToString(tomador.vlrTotalRetencaoAdicional, 2, ',').ToString();
            ideEstabObra.vlrTotalNRetPrinc = FormatHelper.ValorDecimalToString(tomador.vlrTotalNaoRetencaoPrincipal, 2, ',').ToString();
            ideEstabObra.vlrTotalNRetAdic = FormatHelper.ValorDecimalToString(tomador.vlrTotalNaoRetencaoAdicional, 2, ',').ToString();

            // One nfs entry per document of the tomador; an empty list gives an empty array.
            ideEstabObra.nfs = CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs_V1(tomador);

            return ideEstabObra;
        }

        /// <summary>
        /// Cria o Array do TAG de ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs 
        /// </summary>
        /// <param name="tomador">Tomador</param>
        /// <returns>Retorna o Array do ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs</returns>
        private EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs[] CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs_V1(Tomadores tomador)
        {
            List<EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs> lista = new List<EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs>();
            EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs nfs = new EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs();
            foreach (var doc in tomador.ListaDocumentos)
            {
                nfs = new EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs();

                nfs.serie = doc.serie;
                nfs.numDocto = doc.numeroDocumento;
                nfs.dtEmissaoNF = doc.dataEmissaoNF;
                nfs.vlrBruto = FormatHelper.ValorDecimalToString(doc.vlrBruto, 2, ',');
                // obs is set only when non-empty.
                if (!string.IsNullOrEmpty(doc.obs)) nfs.obs = doc.obs;

                // Each document gets its own service breakdown.
                nfs.infoTpServ = CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ_V1(doc);

                lista.Add(nfs);
            }


            return lista.ToArray();
        }

        /// <summary>
        /// Cria o Array do TAG ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ 
        /// </summary>
        /// <param name="Documentos">Documentos</param>
        /// <returns>Retorna o Array do ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ</returns>
        private EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ[] CriarTab_ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ_V1(Documentos doc)
        {
            List<EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ> lista = new List<EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ>();

            EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ servico = new EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ();
            foreach (DocumentosServicos docServ in doc.ListaDocumentosServicos)
            {
                servico = new EnvioServicoPrestadoV1.ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ();

                // Same "100000000" format as v2: a literal 1 followed by eight zero-padded digits,
                // so 5 becomes "100000005".
                servico.tpServico = string.Format("{0:100000000}", ConversorHelper.Int(docServ.tipoServico));
                // The service amounts are formatted with the same call and arguments as every
                // other value in the event.
                servico.vlrBaseRet = FormatHelper.ValorDecimalToString(docServ.vlrBaseRetencao, 2, ',');
                servico.vlrRetencao = FormatHelper.ValorDecimalToString(docServ.vlrRetencao, 2, ',');
                servico.vlrRetSub = FormatHelper.ValorDecimalToString(docServ.vlrRetencaoSub, 2, ',');
                servico.vlrNRetPrinc = FormatHelper.ValorDecimalToString(docServ.vlrNaoRetencaoPrincipal, 2, ',');
                servico.vlrServicos15 = FormatHelper.ValorDecimalToString(docServ.vlrServicos15, 2, ',');
                servico.vlrServicos20 = FormatHelper.ValorDecimalToString(docServ.vlrServicos20, 2, ',');
                servico.vlrServicos25 = FormatHelper.ValorDecimalToString(docServ.vlrServicos25, 2, ',');
                servico.vlrAdicional = FormatHelper.ValorDecimalToString(docServ.vlrAdicional, 2, ',');
                servico.vlrNRetAdic = FormatHelper.ValorDecimalToString(docServ.vlrNaoRetencaoAdicional, 2, ',');


                lista.Add(servico);
            }

            return lista.ToArray();
        }

        #endregion

        #region Processar Retorno Envio Lote

        /// <summary>
        /// Parses the v1 batch response in one pass, without polling of its own: cdStatus "0" means
        /// the per-event results are read, and any other status throws RegraDeNegocioException with
        /// descRetorno, which EnviarEvento turns into Motivo.
        /// </summary>
        private void ProcessarRetorno_V1(Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string retornoMensagem = "";
            string retornoMensagemErro = "";

            // An empty response throws a plain Exception, which EnviarEvento does not catch, so it
            // reaches the caller.
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                throw new Exception(retornoMensagem);
            }

            // Serializar a classe gerada através do XSD
            XmlHelper xmlHelper = new XmlHelper();
            RetornoServicoPrestadoAssincronaV1.Reinf eSocialC = Evvavex.Serialization.Xml.XmlHelper.Deserialize<RetornoServicoPrestadoAssincronaV1.Reinf>(xmlRetorno);
 
            RetornoServicoPrestadoAssincronaV1.ReinfRetornoLoteEventos RetEnvioLoteServPrestador = new RetornoServicoPrestadoAssincronaV1.ReinfRetornoLoteEventos();
            RetEnvioLoteServPrestador = eSocialC.retornoLoteEventos;

            RetornoServicoPrestadoAssincronaV1.TStatus status = new RetornoServicoPrestadoAssincronaV1.TStatus();
            status = RetEnvioLoteServPrestador.status;


            // The status is compared as text, so only exactly "0" counts as the accepted path.
            if (status.cdStatus == "0")
            {
                RetornoServicoPrestadoAssincronaV1.ReinfRetornoLoteEventosRetornoEventos listaEventos = new RetornoServicoPrestadoAssincronaV1.ReinfRetornoLoteEventosRetornoEventos();
                listaEventos = RetEnvioLoteServPrestador.retornoEventos;

                List<RetornoServicoPrestadoAssincronaV1.TArquivoReinf> eventos = new List<RetornoServicoPrestadoAssincronaV1.TArquivoReinf>();
                if (listaEventos.evento.Count() > 0)
                {
                    eventos = listaEventos.evento.ToList();
                    if (eventos.Count > 0)
                    {
                        // Each entry's Any element holds one event result; as in v2, only results
                        // containing evtTotal are read.
                        foreach (var item in eventos)
                        {
                            XmlElement xmlRetornoSI = item.Any;
                            XmlDocument xmlRetornoSIDocument = new XmlDocument();

                            xmlRetornoSIDocument.LoadXml(xmlRetornoSI.OuterXml);

                            if (xmlRetornoSIDocument.GetElementsByTagName("evtTotal").Count > 0)
                            {

                                RetornoServicoPrestadoV1.Reinf retornoServicoPrestadoReinf = Evvavex.Serialization.Xml.XmlHelper.Deserialize<RetornoServicoPrestadoV1.Reinf>(xmlRetornoSIDocument);
                                RetornoServicoPrestadoV1.ReinfEvtTotal retornoServicoPrestadoEvtTotal = new RetornoServicoPrestadoV1.ReinfEvtTotal();
                                retornoServicoPrestadoEvtTotal = retornoServicoPrestadoReinf.evtTotal;

                                RetornoServicoPrestadoV1.ReinfEvtTotalIdeRecRetorno retornoServicoPrestadoideRecRetorno = new RetornoServicoPrestadoV1.ReinfEvtTotalIdeRecRetorno();
                                retornoServicoPrestadoideRecRetorno = retornoServicoPrestadoEvtTotal.ideRecRetorno;

                                RetornoServicoPrestadoV1.TStatus retornoServicoPrestadoideStatus = new RetornoServicoPrestadoV1.TStatus();
                                retornoServicoPrestadoideStatus = retornoServicoPrestadoideRecRetorno.ideStatus;

                                // cdRetorno 1 builds occurrence text the same way as v2, but the
                                // v1 prefix is "@Erro: " with a space, followed by the entry's
                                // lower-case id.
                                if (retornoServicoPrestadoideStatus.cdRetorno == 1)
                                {
                                    List<RetornoServicoPrestadoV1.TRegistroOcorrencias> listaReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs = new List<RetornoServicoPrestadoV1.TRegistroOcorrencias>();
                                    listaReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs = retornoServicoPrestadoideStatus.regOcorrs.ToList();
                                    string retornoMensagemEvento = "";
                                    foreach (var tRegistroOcorrencias in listaReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs)
                                    {
                                        if (!string.IsNullOrEmpty(retornoMensagem)) retornoMensagemEvento += "\n";
                                        retornoMensagemEvento += "{0}-{1}".ToFormat(tRegistroOcorrencias.codResp, tRegistroOcorrencias.dscResp);
                                    }
                                    if (retornoMensagemEvento.Length > 0) retornoMensagemErro = retornoMensagemErro + "@Erro: " + item.id.ToString() + "\n " + retornoMensagemEvento;

                                    RetornoServicoPrestadoV1.ReinfEvtTotalInfoRecEv evtInfoRecEv = new RetornoServicoPrestadoV1.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = retornoServicoPrestadoEvtTotal.infoRecEv;

                                    // The tomador is found by comparing its ID with idEv, and its
                                    // result fragments are located by the lower-case "id"
                                    // attribute.
                                    Tomadores tomadores = reinf.ListaTomadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));
                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = retornoServicoPrestadoideStatus.cdRetorno;
                                    retornos.tpEv = evtInfoRecEv.tpEv;

                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");
                                    tomadores.retEventos = retornos;

                                }
                                else if (retornoServicoPrestadoideStatus.cdRetorno == 0)
                                {
                                    // cdRetorno 0 records the processing time, hash and event type
                                    // from infoRecEv.
                                    RetornoServicoPrestadoV1.ReinfEvtTotalInfoRecEv evtInfoRecEv = new RetornoServicoPrestadoV1.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = retornoServicoPrestadoEvtTotal.infoRecEv;

                                    RetornoServicoPrestadoV1.ReinfEvtTotalInfoTotal evtInfoTotal = new RetornoServicoPrestadoV1.ReinfEvtTotalInfoTotal();
                                    evtInfoTotal = retornoServicoPrestadoEvtTotal.infoTotal;

                                    Tomadores tomadores = reinf.ListaTomadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));
                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = retornoServicoPrestadoideStatus.cdRetorno;
                                    retornos.dhProcess = evtInfoRecEv.dhProcess;
                                    retornos.hash = evtInfoRecEv.hash;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    // In v1, nrRecArqBase comes from infoTotal, not from infoRecEv
                                    // as in v2.
                                    retornos.nrRecArqBase = evtInfoTotal.nrRecArqBase;

                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");
                                    tomadores.retEventos = retornos;

                                    // As in v2, this replaces any earlier message, so only the
                                    // last accepted event's text survives.
                                    retornoMensagem = "@"+ retornoServicoPrestadoideStatus.descRetorno+": " + evtInfoRecEv.idEv;
                                }
                                else if (retornoServicoPrestadoideStatus.cdRetorno == 2)
                                {
                                    RetornoServicoPrestadoV1.ReinfEvtTotalInfoRecEv evtInfoRecEv = new RetornoServicoPrestadoV1.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = retornoServicoPrestadoEvtTotal.infoRecEv;

                                    RetornoServicoPrestadoV1.ReinfEvtTotalInfoTotal evtInfoTotal = new RetornoServicoPrestadoV1.ReinfEvtTotalInfoTotal();
                                    evtInfoTotal = retornoServicoPrestadoEvtTotal.infoTotal;

                                    Tomadores tomadores = reinf.ListaTomadores.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));
                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = retornoServicoPrestadoideStatus.cdRetorno;
                                    retornos.dhProcess = evtInfoRecEv.dhProcess;
                                    retornos.hash = evtInfoRecEv.hash;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    // cdRetorno 2 keeps the entry protocol nrProtEntr instead of a
                                    // receipt number.
                                    retornos.nrProtEnt = evtInfoRecEv.nrProtEntr;
    
                                    // Salva o XML de ENVIO e RETORNO
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");
                                    tomadores.retEventos = retornos;

                                    // Same "@desc: idEv" message as cdRetorno 0, again replacing
                                    // any earlier one.
                                    retornoMensagem = "@"+ retornoServicoPrestadoideStatus.descRetorno+": " + evtInfoRecEv.idEv;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Any cdStatus other than "0" stops the send here; EnviarEvento then sets Motivo
                // to "Erro:" followed by descRetorno.
                throw new RegraDeNegocioException(status.descRetorno);
            }

            // Same composition as v2: the last cdRetorno 0 or 2 message followed by all
            // accumulated error texts. This Motivo decides the save folder unless polling runs
            // afterwards and rewrites it.
            reinf.Motivo = retornoMensagem + retornoMensagemErro;
        }

        #endregion


        #endregion

    }
}
