/*
 * Builds, signs, sends and reads back the EFD-Reinf contributor information event (evtInfoContri)
 * for one Reinf object, in either the layout 2 asynchronous form or the layout 1 synchronous form.
 * EnviarEvento picks the path from VersaoLeiaute. Each path turns the Reinf data into a schema
 * object tree through the CriarTag_ builders, serializes it, strips namespaces and signs it with
 * the certificate. It then wraps it in a one-event batch, saves and validates the batch, and
 * transmits it. The layout 2 path then polls the protocol returned by the service, while layout 1
 * reads the event results straight from the send reply. Results come back by mutating the Reinf
 * argument (IdLote, XmlEnvio, XmlRetEnvio, Motivo, and retEventos on the matching
 * CadastroContribuinte), and the event must be generated before the batch is wrapped because
 * generation sets the IdLote that the batch id, file names and reply matching all use.
 */
using Evvavex.Util;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Xml;
using EnvioLoteEventosAssincrono = Jalritor.EFDReinf.Schemas.v2_01_02.envioLoteEventosAssincrono;
using EnvioLoteEventos = Jalritor.EFDReinf.Schemas.v1_05_01.envioLoteEventos;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Holds no per-call state other than the XmlHelper field; everything a send produces is
    /// written back onto the Reinf passed in, not kept on this object.
    /// </summary>
    public class InfoContribuinte
    {
        /// <summary>
        /// Shared helper used by both send paths to strip namespaces, save the batch and reply
        /// files and build their names; GerarReinf, GerarReinfV1 and the reply readers create their
        /// own local helper instances instead.
        /// </summary>
        Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new Jalritor.EFDReinf.UtilReinf.XmlHelper();
        public InfoContribuinte() { }

        #region [ Enviar Evento R-1000 V2 ]
        /// <summary>
        /// Public entry point. Returns the same Reinf instance it received, after the chosen send
        /// path has filled its output fields. The edicao flag selects an alteracao block (true) or
        /// an inclusao block (false) inside infoContri.
        /// </summary>
        public Jalritor.EFDReinf.Entidade.Reinf EnviarEvento(Jalritor.EFDReinf.Entidade.Reinf reinf, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, bool edicao = false)
        {
            //verifica se certificado vencido
            DateTime dataVencimento = ConversorHelper.Date(certificado.GetExpirationDateString());

            if (dataVencimento < DateTime.Now)
            {
                // Thrown outside the try block, so an expired certificate reaches the caller as an
                // exception instead of being written into Motivo.
                throw new RegraDeNegocioException(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
            }

            try
            {
                // Only the exact string "2" selects the asynchronous layout; any other value, such
                // as "2.0" or an empty string, goes to the layout 1 path.
                if (reinf.VersaoLeiaute.Equals("2"))
                    EnviarEvento_V2(reinf, certificado, edicao);
                else
                    EnviarEvento_V1(reinf, certificado, edicao);
            }
            catch (RegraDeNegocioException m)
            {
                // Only business-rule failures are turned into a Motivo of the form
                // "Erro:<message>"; a missing contact name, for example, yields "Erro:Não
                // informado o Nome do Contador da Empresa". Other exception types, such as the
                // ApplicationException raised by the layout 1 reply reader, propagate to the
                // caller unchanged.
                reinf.Motivo = "Erro:" + m.Message;
            }

            return reinf;
        }

        /// <summary>
        /// Layout 2 send. The order of steps matters: the event is generated first, which sets
        /// IdLote, before the batch wrapper reads IdLote. The batch is saved before validation, so
        /// the file is written whatever validation then does. The protocol query can only run after
        /// the send reply has been read into reinf.
        /// </summary>
        private void EnviarEvento_V2(Reinf reinf, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, bool edicao = false)
        {
            // Folder set for this send, derived from the start date and the chosen save path; its
            // Reinf_Envio, Reinf_EnvioRetorno and Reinf_EnvioRetornoErros members are the targets
            // used below.
            var patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);


            // The base address depends on the environment type converted to a byte; the
            // asynchronous reception route is obtained separately and passed alongside it to
            // Transmitir, and the protocol query later rebuilds the same base.
            string url = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            var urlRecepcaoAssincrono = WebServiceURL.RetornaApiURLRecepcaoAssincrono();

            // Builds the unsigned evtInfoContri document and, as a side effect, sets reinf.IdLote
            // and every contributor's ID. Missing contact data makes the builders throw from here,
            // before anything is saved or sent.
            XmlDocument xmlReq = GerarReinf(reinf, edicao);

            // Signs the element named evtInfoContri with the certificate; the signed document's
            // root element is what gets embedded in the batch.
            XmlDocument xmlAss = AssinarXML.AssinarXml(xmlReq, "evtInfoContri", certificado);

            EnvioLoteEventosAssincrono.Reinf reinfE = new EnvioLoteEventosAssincrono.Reinf();
            // The batch-level contributor identification repeats the inscription type and number
            // that the event's own ideContri carries.
            var ideContri = new EnvioLoteEventosAssincrono.TIdeContribuinte();
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);

            // The batch always holds exactly one event, the signed evtInfoContri, and its entry Id
            // equals IdLote so the reply can be matched back to it.
            var evtsEnvio = new EnvioLoteEventosAssincrono.ReinfEnvioLoteEventos
            {
                ideContribuinte = ideContri,
                eventos = new EnvioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos
                {
                    evento = new List<EnvioLoteEventosAssincrono.TArquivoReinf>(new List<EnvioLoteEventosAssincrono.TArquivoReinf> {
                        new EnvioLoteEventosAssincrono.TArquivoReinf(){
                            // DocumentElement is the signed root node; it is embedded as an
                            // element, not as text.
                            Any = xmlAss.DocumentElement,
                            Id = reinf.IdLote.ToString()
                        }}
                    ).ToArray()
                }
            };
            reinfE.envioLoteEventos = evtsEnvio;
            // Serializes the whole batch; namespaces are stripped right after, so the saved,
            // validated and transmitted documents all share the same namespace-free form.
            var xml = Evvavex.Serialization.Xml.XmlHelper.Serialize<EnvioLoteEventosAssincrono.Reinf>(reinfE);

            //removendo namespaces...
            xml.LoadXml(xmlHelper.RemoverNameSpaceXML(xml));

            //salva xml envio criado e assinado
            reinf.XmlEnvio = xmlHelper.SalvarXML(xml, patch.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev1000_env), reinf);

            // Validation runs on the same namespace-free batch that was just saved, so the saved
            // file reflects exactly what is validated and then sent.
            ValidarXml.ValidarXMLEnvioLoteContribuinte(xml);

            Transmissao _transmissao = new Transmissao();

            // Transmits with the certificate to the base address and the asynchronous reception
            // route; the returned document is the initial send reply, not the final processing
            // result.
            XmlDocument xmlRetorno = _transmissao.Transmitir(xml, certificado, url, urlRecepcaoAssincrono);

            // reinf is passed by ref into the reader of the initial reply; the checks that follow
            // depend on the ProtocoloEnvioLote and Motivo values present on reinf after it
            // returns.
            ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, xmlRetorno);

            //CONSULTAR O PROTOCOLO CASO SEJA RETORNO incial com a tag  PROTOCOLO!!
            if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote))
            {
                // Polling overwrites Motivo with the processing outcome, so the success test below
                // sees that outcome when a protocol was issued and the initial reply's Motivo
                // otherwise.
                ConsultarProcessamentoProtocolo(ref reinf, certificado, xml);
            }

            // The substring "SUCESSO" anywhere in Motivo decides the folder. A Motivo of
            // "@SUCESSO: ID1" saves to Reinf_EnvioRetorno and sets XmlRetEnvio, while any Motivo
            // without it only stores a copy under Reinf_EnvioRetornoErros. In both cases the file
            // saved is the initial send reply, not the polled processing reply.
            if (reinf.Motivo.Contains("SUCESSO"))
            {
                reinf.XmlRetEnvio = xmlHelper.SalvarXML(xmlRetorno, patch.Reinf_EnvioRetorno, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev1000_env_ret), null);
            }
            else
            {
                // The error copy uses the same file name a success copy would get but lands in a
                // separate folder, and XmlRetEnvio is left unchanged.
                xmlHelper.SalvarXML(xmlRetorno, patch.Reinf_EnvioRetornoErros, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev1000_env_ret), null);
            }
        }

        /// <summary>
        /// Layout 2 event builder. It takes the event id from the first contributor entry, so an
        /// empty ListaContribuinte fails here before anything is built. It stores that id as
        /// IdLote, which later steps use as the batch entry Id, the file-name key and the
        /// reply-matching key.
        /// </summary>
        private XmlDocument GerarReinf(Reinf reinf, bool edicao = false)
        {
            var _reinf = new Schemas.v2_01_02.evtInfoContribuinte.Reinf();

            //cria tag evento e passa id
            var evtInfoContri = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContri();
            // Entries after the first do not supply the id; the infoCadastro builder later
            // overwrites every entry's ID with this same value.
            evtInfoContri.id = reinf.ListaContribuinte[0].ID.ToString();
            reinf.IdLote = evtInfoContri.id.ToString();
            //Insere tag de ideContri - 
            evtInfoContri.ideContri = CriarTag_ReinfEvInfoContrilDeContri(reinf);

            //insere tag de ideEvento
            evtInfoContri.ideEvento = CriarTag_ReinfEvtInfoContriIdeEvento(reinf);

            //Insere Tag de InfoCon Evento
            evtInfoContri.infoContri = CriarTag_ReinfEvtInfoContriInfoContri(reinf, edicao);

            _reinf.evtInfoContri = evtInfoContri;

            // Serialized with the layout 2 schema classes; the following lines reload the same
            // XmlDocument from its namespace-stripped text before it is returned for signing.
            var xml = Evvavex.Serialization.Xml.XmlHelper.Serialize<Schemas.v2_01_02.evtInfoContribuinte.Reinf>(_reinf);
            XmlHelper xmlHelper = new XmlHelper();
            xml.LoadXml(xmlHelper.RemoverNameSpaceXML(xml));

            return xml;
        }

        /// <summary>
        /// Fills ideEvento. Environment type and emission process go through System.Convert.ToByte,
        /// which raises OverflowException for values outside 0–255 and FormatException for
        /// non-numeric text; the process version is copied as text.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriIdeEvento CriarTag_ReinfEvtInfoContriIdeEvento(Reinf reinf)
        {
            var ideEvento = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriIdeEvento();

            ideEvento.tpAmb = System.Convert.ToByte(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = System.Convert.ToByte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso.ToString();

            return ideEvento;
        }

        /// <summary>
        /// ideContri for the event body: tpInsc goes through ConversorHelper.Byte and nrInsc is
        /// taken as text, matching the batch-level identification built in EnviarEvento_V2.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriIdeContri CriarTag_ReinfEvInfoContrilDeContri(Reinf reinf)
        {
            var ideContri = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriIdeContri();
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao.ToString();

            return ideContri;
        }

        /// <summary>
        /// Chooses exactly one shape for infoContri: with edicao false it fills an inclusao block,
        /// with edicao true an alteracao block. Item is the schema's choice member, so whichever
        /// object is assigned decides which element is written.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContri CriarTag_ReinfEvtInfoContriInfoContri(Reinf reinf, bool edicao = false)
        {


            var _infoContri = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContri();

            //Se edicao = false, Inclusão.
            if (!edicao)
            {
                //Inclusão - evtInfoContri/infoContri/inclusao
                var inclusao = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusao();

                // The period and the registration data both read from ListaContribuinte; the
                // period comes from the first entry only.
                inclusao.idePeriodo = CriarTag_ReinfEvtInfoContriInfoContriInclusaoIdePeriodo(reinf);
                inclusao.infoCadastro = CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastro(reinf);

                _infoContri.Item = inclusao;
            }
            else
            {
                //Alteração evtInfoContri/infoContri/alteracao
                var alteracao = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracao();

                alteracao.idePeriodo = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo(reinf);
                alteracao.infoCadastro = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro(reinf);

                _infoContri.Item = alteracao;
            }

            return _infoContri;
        }

        #region [evtInfoContri/infoContri/inclusao V2 ]

        #region [ Tags Inclusao ]

        /// <summary>
        /// Validity period for an inclusion. The Select-then-ToList makes a new list holding the
        /// same entry objects, not copies. Only the first entry's iniValid and fimValid are used.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoIdePeriodo CriarTag_ReinfEvtInfoContriInfoContriInclusaoIdePeriodo(Reinf reinf)
        {
            var idePeriodo = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoIdePeriodo();
            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();
            idePeriodo.iniValid = listaContribuinte[0].iniValid.ToString();


            // fimValid is set only when its text form is non-empty; otherwise the property stays
            // unset and no end of validity is sent.
            if (!string.IsNullOrEmpty(listaContribuinte[0].fimValid.ToString()))
                idePeriodo.fimValid = listaContribuinte[0].fimValid.ToString();

            return idePeriodo;
        }

        #region [evtInfoContri/infoContri/inclusao/infoCadastro V2]

        #region [Tags InfoCadastro ]

        /// <summary>
        /// Registration data for an inclusion. Every contributor entry is visited: each one's ID is
        /// set to IdLote, and the infoCadastro fields are reassigned on every pass. With several
        /// entries the returned block therefore carries the last entry's values, while the contact
        /// checks run for all of them.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastro CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastro(Reinf reinf)
        {
            var infoCadastro = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastro();

            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();

            foreach (var item in listaContribuinte)
            {
                // Copies IdLote onto the entry so the reply readers can later find it by matching
                // ID against the event id the service returns.
                item.ID = reinf.IdLote;

                // Tax classification is formatted with at least two digits: 3 becomes "03", while
                // 85 stays "85".
                infoCadastro.classTrib = ConversorHelper.Int(item.classificacaoTributaria).ToString("00");

                // The indicator fields are narrowed to bytes through ConversorHelper before being
                // placed in the schema object.
                infoCadastro.indEscrituracao = ConversorHelper.Byte(item.indicativoEscrituracao);

                infoCadastro.indDesoneracao = ConversorHelper.Byte(item.indicativoDesoneracao);

                infoCadastro.indAcordoIsenMulta = ConversorHelper.Byte(item.indicativoAcordoIsencaoMulta);

                //Alteração chamado 32294
                //Cadastro indSitPJ indicativo da situação PJ 0 - Normal  1 – Em recuperação judicial, nas hipóteses admitidas nas normas de direito falimentar e de recuperação de empresas
                if (reinf.Contribuinte_tipoInscricao == (int)TipoInscricao.CNPJ)
                {
                    // The serializer only writes indSitPJ when this companion flag is true, so the
                    // PJ situation indicator is sent for CNPJ inscriptions and left out for any
                    // other inscription type.
                    infoCadastro.indSitPJSpecified = true;
                    infoCadastro.indSitPJ = ConversorHelper.Byte(item.indicativoSituacaoPJ);
                }
                else
                {
                    infoCadastro.indSitPJSpecified = false;
                }

                // Throws RegraDeNegocioException if mandatory contact data is missing;
                // EnviarEvento turns that into Motivo before any file is saved or anything is
                // sent.
                infoCadastro.contato = CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato(item);

                // Software-house data is always sent as a one-element array built from the same
                // entry.
                infoCadastro.softHouse = CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse(item);



            }

            return infoCadastro;
        }

        #region [ Tags ideContato ]

        /// <summary>
        /// Validates and copies the accountant contact for an inclusion. The checks run in the
        /// order name, CPF, landline present, landline length, and only the first failure is
        /// reported.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato(CadastroContribuinte contribuinte)
        {
            var ideContato = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato();

            if (string.IsNullOrEmpty(contribuinte.Contato_nomeContato.ToString()))
                throw new RegraDeNegocioException("Não informado o Nome do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_cpfContato.ToString()))
                throw new RegraDeNegocioException("Não informado o CPF do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_foneFixo.ToString()))
                throw new RegraDeNegocioException("Não informado o Telefone do Contador");

            // The landline must have at least 10 characters including the area code: a two-digit
            // area code plus an eight-digit number gives exactly 10 and passes, while eight digits
            // without the area code is rejected. The mobile phone and email are copied without any
            // check.
            if (contribuinte.Contato_foneFixo.ToString().Length < 10)
                throw new RegraDeNegocioException("Telefone Contador precisar ter no minimo 10 caracteres contando com DDD");

            ideContato.nmCtt = contribuinte.Contato_nomeContato.ToString();
            ideContato.cpfCtt = contribuinte.Contato_cpfContato.ToString();
            ideContato.foneFixo = contribuinte.Contato_foneFixo.ToString();
            ideContato.foneCel = contribuinte.Contato_foneCelular.ToString();
            ideContato.email = contribuinte.Contato_email.ToString();

            return ideContato;
        }
        #endregion

        #region [ Tags ideContato ]

        /// <summary>
        /// Same ordered checks and copies as the inclusion contact builder, producing the alteracao
        /// schema type; the two must be kept in step whenever the validation rules change.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato(CadastroContribuinte contribuinte)
        {
            var ideContato = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato();

            if (string.IsNullOrEmpty(contribuinte.Contato_nomeContato.ToString()))
                throw new RegraDeNegocioException("Não informado o Nome do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_cpfContato.ToString()))
                throw new RegraDeNegocioException("Não informado o CPF do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_foneFixo.ToString()))
                throw new RegraDeNegocioException("Não informado o Telefone do Contador");

            if (contribuinte.Contato_foneFixo.ToString().Length < 10)
                throw new RegraDeNegocioException("Telefone Contador precisar ter no minimo 10 caracteres contando com DDD");

            ideContato.nmCtt = contribuinte.Contato_nomeContato.ToString();
            ideContato.cpfCtt = contribuinte.Contato_cpfContato.ToString();
            ideContato.foneFixo = contribuinte.Contato_foneFixo.ToString();
            ideContato.foneCel = contribuinte.Contato_foneCelular.ToString();
            ideContato.email = contribuinte.Contato_email.ToString();

            return ideContato;
        }
        #endregion


        #region [ Tags SoftHouse ]

        /// <summary>
        /// Builds the software-house list for an inclusion; it always contains exactly one entry,
        /// copied field by field from the contributor entry.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse[] CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse(CadastroContribuinte contribuinte)
        {
            IList<Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse> SoftHouses = new List<Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse>();

            var softHouse = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse();

            softHouse.cnpjSoftHouse = contribuinte.Software_cnpjSoftwareHouse.ToString();
            softHouse.nmRazao = contribuinte.Software_nomeRazao.ToString();
            softHouse.nmCont = contribuinte.Software_nomeContato.ToString();
            softHouse.telefone = contribuinte.Software_telefone.ToString();
            softHouse.email = contribuinte.Software_email.ToString();

            SoftHouses.Add(softHouse);


            return SoftHouses.ToArray();
        }

        #endregion

        #endregion [Tags InfoCadastro ]

        #endregion [evtInfoContri/infoContri/inclusao/infoCadastro V2]

        #endregion [Tags Inclusao ]

        #endregion //evtInfoContri/infoContri/inclusao V2

        #region [evtInfoContri/infoContri/alteracao V2 ]

        #region [ Tags Alteração ]

        /// <summary>
        /// Alteration validity period, built the same way as the inclusion period and from the
        /// first contributor entry only.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo CriarTag_ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo(Reinf reinf)
        {
            var idePeriodo = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo();
            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();
            idePeriodo.iniValid = listaContribuinte[0].iniValid.ToString();


            if (!string.IsNullOrEmpty(listaContribuinte[0].fimValid.ToString()))
                idePeriodo.fimValid = listaContribuinte[0].fimValid.ToString();

            return idePeriodo;
        }
        #region [evtInfoContri/infoContri/alteracao/infoCadastro V2]
        /// <summary>
        /// Alteration counterpart of the software-house builder, with the same single-entry result.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse[] CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse(CadastroContribuinte contribuinte)
        {
            IList<Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse> SoftHouses = new List<Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse>();

            var softHouse = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse();

            softHouse.cnpjSoftHouse = contribuinte.Software_cnpjSoftwareHouse.ToString();
            softHouse.nmRazao = contribuinte.Software_nomeRazao.ToString();
            softHouse.nmCont = contribuinte.Software_nomeContato.ToString();
            softHouse.telefone = contribuinte.Software_telefone.ToString();
            softHouse.email = contribuinte.Software_email.ToString();

            SoftHouses.Add(softHouse);


            return SoftHouses.ToArray();
        }

        /// <summary>
        /// Alteration counterpart of the inclusion infoCadastro builder: same per-entry ID
        /// assignment, two-digit classification, CNPJ-only indSitPJ and contact validation, using
        /// the alteracao schema types; the last entry's values are the ones returned.
        /// </summary>
        private Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro(Reinf reinf)
        {
            var infoCadastro = new Schemas.v2_01_02.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro();

            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();

            foreach (var item in listaContribuinte)
            {

                item.ID = reinf.IdLote;


                infoCadastro.classTrib = ConversorHelper.Int(item.classificacaoTributaria).ToString("00");

                infoCadastro.indEscrituracao = ConversorHelper.Byte(item.indicativoEscrituracao);

                infoCadastro.indDesoneracao = ConversorHelper.Byte(item.indicativoDesoneracao);

                infoCadastro.indAcordoIsenMulta = ConversorHelper.Byte(item.indicativoAcordoIsencaoMulta);

                //Alteração chamado 32294
                //Cadastro indSitPJ indicativo da situação PJ 0 - Normal  1 – Em recuperação judicial, nas hipóteses admitidas nas normas de direito falimentar e de recuperação de empresas
                if (reinf.Contribuinte_tipoInscricao == (int)TipoInscricao.CNPJ)
                {
                    infoCadastro.indSitPJSpecified = true;
                    infoCadastro.indSitPJ = ConversorHelper.Byte(item.indicativoSituacaoPJ);
                }
                else
                {
                    infoCadastro.indSitPJSpecified = false;
                }

                infoCadastro.contato = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato(item);


                infoCadastro.softHouse = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse(item);
            }

            return infoCadastro;
        }
        #endregion

        #endregion

        #endregion //evtInfoContri/infoContri/alteracao V2

        /// <summary>
        /// Wraps an event document in the SOAP template for batch reception. The argument is
        /// modified, because its first child node is removed before its Reinf content is read. If
        /// the template holds no Reinf element, the template is returned unchanged and the argument
        /// is left untouched.
        /// </summary>
        public XmlDocument CriarEnvelopeEvento(XmlDocument xml)
        {
            // Count() on a string counts its characters, so this rejects an empty template with a
            // business-rule exception.
            if (SOAP_Envelopes.SOAP_Eventos_EnvioLote.Count() == 0)
                throw new RegraDeNegocioException("O envelope SOAP de Recepção de Evento não foi localizado");

            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(SOAP_Envelopes.SOAP_Eventos_EnvioLote);

            if (xmlDoc.GetElementsByTagName("Reinf").Count > 0)
            {
                var xmlNode = xmlDoc.GetElementsByTagName("Reinf")[0];
                // Drops the input's first child node. For a document that starts with an XML
                // declaration that node is the declaration, and only the Reinf element's inner XML
                // is then copied into the template's Reinf element.
                xml.RemoveChild(xml.FirstChild);
                xmlNode.InnerXml = xml.GetElementsByTagName("Reinf")[0].InnerXml;
            }
            return xmlDoc;
        }

        /// <summary>
        /// Polls the asynchronous service for the result of the batch identified by
        /// ProtocoloEnvioLote. It makes at most three queries, each after a 3-second sleep, so the
        /// calling thread blocks for about 3 to 9 seconds plus query time. A reply code of 1 keeps
        /// polling and any other code stops. Exceptions from the reply reader end the loop and
        /// propagate.
        /// </summary>
        public void ConsultarProcessamentoProtocolo(ref Reinf reinf, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, XmlDocument xmlEnvio)
        {
            string url = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
            // The query route embeds the protocol number, so this must only run after the send
            // reply has filled ProtocoloEnvioLote.
            var urlConsulta = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

            //pequeno delay só para esperar por 3 segundos para processar o arquivo recem enviado para então consulta-lo.
            for (int i = 1; i <= 3; i++)
            {
                // Sleeps before every query, the first one included, so the service has time to
                // process the batch just sent.
                Thread.Sleep(3000);
                // A new transmitter is created for each query; none is kept between iterations.
                Transmissao _transmissao = new Transmissao();
                XmlDocument xmlRetorno = _transmissao.ConsultarProtocoloLote(certificado, url, urlConsulta);

                var sucesso = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, xmlRetorno);
                // Codes 2 or 3 end the loop once that reply's event results have been read into
                // reinf. If the third reply still returns 1, the loop ends anyway and Motivo keeps
                // the pending text from that reply.
                if (sucesso != 1)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Reads one asynchronous query reply into reinf and returns its cdResposta. Codes 2 and 3
        /// walk the per-event results. Any other code is either thrown as a business-rule error or,
        /// for code 1, written to Motivo as a pending message. When nothing is thrown, Motivo is
        /// overwritten at the end with retorno followed by erros.
        /// </summary>
        private int ProcessarRetornoConsultaLoteProtocolo(ref Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                // An empty reply is raised as a business-rule error, so EnviarEvento reports it
                // through Motivo instead of letting it reach the caller.
                throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
            }

            string retorno = "";
            string erros = "";
            Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new UtilReinf.XmlHelper();

            Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf retornoLote = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);

            Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono retLote = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
            retLote = retornoLote.retornoLoteEventosAssincrono;

            Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus statusProc = new Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();
            statusProc = retLote.status;

            string motRetorno = string.Empty;
            string erroRetorno = string.Empty;

            // The response code is normalized through ConversorHelper.Int and compared as text;
            // only 2 and 3 lead to per-event processing.
            if (Evvavex.Util.ConversorHelper.Int(statusProc.cdResposta).ToString().Equals("2") || Evvavex.Util.ConversorHelper.Int(statusProc.cdResposta).ToString().Equals("3"))
            {
                // When the reply has no retornoEventos block, no event is read and Motivo ends up
                // as an empty string.
                if (retornoLote.retornoLoteEventosAssincrono.retornoEventos != null)
                {
                    Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos retornoEventos = new Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
                    retornoEventos = retLote.retornoEventos;

                    if (retornoEventos.evento.Count() > 0)
                    {
                        Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento[] lstEventos = retornoEventos.evento;

                        foreach (Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento detEventos in lstEventos)
                        {
                            // Each event result arrives as a raw XmlElement; it is reloaded into
                            // its own document so it can be searched and deserialized on its own.
                            XmlElement eventoXML = detEventos.retornoEvento;

                            XmlDocument retEvento = new XmlDocument();
                            retEvento.LoadXml(eventoXML.OuterXml);

                            // Only event results containing an evtTotal element are read; any
                            // others are skipped without changing Motivo.
                            if (retEvento.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                Schemas.v2_01_02.retornoTotalizadorEvento.Reinf retEvtTot = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v2_01_02.retornoTotalizadorEvento.Reinf>(retEvento);


                                Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal evtTotal = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotal();
                                evtTotal = retEvtTot.evtTotal;

                                Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno ideRecRetorno = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = evtTotal.ideRecRetorno;

                                Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus ideStatus = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatus();
                                ideStatus = ideRecRetorno.ideStatus;

                                // cdRetorno 1 means the event was rejected: its occurrences are
                                // joined one per line as "code-description" and then appended to
                                // erros under the event Id.
                                if (ideStatus.cdRetorno == 1)
                                {
                                    List<Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs> lista = new List<Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs>();
                                    lista = ideStatus.regOcorrs.ToList();

                                    string mensagens = "";

                                    foreach (Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetornoIdeStatusRegOcorrs ret in lista)
                                    {
                                        // A newline is added only between entries, so occurrences
                                        // (10, "x") and (20, "y") produce "10-x\n20-y".
                                        if (!string.IsNullOrEmpty(mensagens)) mensagens += "\n";
                                        mensagens += string.Format("{0}-{1}", ret.codResp, ret.dscResp);
                                    }

                                    // Errors accumulate across events in erros, each block
                                    // starting with "@Erro:"; for event Id "ID1" the block reads
                                    // "@Erro:ID1\n " followed by the messages.
                                    if (mensagens.Length > 0)
                                        erros += "@Erro:" + detEventos.Id.ToString() + "\n " + mensagens;

                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = evtTotal.infoRecEv;

                                    // Finds the contributor entry whose ID equals the returned
                                    // event id. The builders set every entry's ID to IdLote, which
                                    // is the event id, so the first entry in the list matches.
                                    var contribuinte = reinf.ListaContribuinte.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    // PegarXML pulls from the sent batch and from this reply the
                                    // fragment whose Id attribute equals the event id; layout 2
                                    // uses the capitalised attribute name Id.
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");
                                    contribuinte.retEventos = retornos;
                                }
                                else if (ideStatus.cdRetorno == 0)
                                {
                                    // cdRetorno 0 means accepted: the processing time, the hash
                                    // and, when present, the base receipt number are stored.
                                    // retorno then becomes "@<descRetorno>: <event id>", replacing
                                    // any earlier event's text.
                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = evtTotal.infoRecEv;

                                    var contribuinte = reinf.ListaContribuinte.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.dhProcess = evtInfoRecEv.dhProcess;
                                    retornos.hash = evtInfoRecEv.hash;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    if (evtInfoRecEv.nrRecArqBase != null)
                                    {
                                        retornos.nrRecArqBase = evtInfoRecEv.nrRecArqBase;
                                    }
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");
                                    contribuinte.retEventos = retornos;

                                    // A description "X" with event id "ID1" sets retorno to "@X:
                                    // ID1"; EnviarEvento_V2 later searches this text for
                                    // "SUCESSO".
                                    retorno = "@" + ideStatus.descRetorno + ": " + evtInfoRecEv.idEv;

                                }
                                else if (ideStatus.cdRetorno == 2)
                                {
                                    // For cdRetorno 2, retorno first takes the bare description
                                    // and is then replaced by the "@description: id" form once the
                                    // result is stored. This branch records the entry protocol
                                    // number instead of the base receipt number.
                                    retorno = ideStatus.descRetorno;
                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = evtTotal.infoRecEv;

                                    Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTot = new Schemas.v2_01_02.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();

                                    infoTot = evtTotal.infoTotal;

                                    var contribuinte = reinf.ListaContribuinte.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.dhProcess = evtInfoRecEv.dhProcess;
                                    retornos.hash = evtInfoRecEv.hash;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    retornos.nrProtEnt = evtInfoRecEv.nrProtEntr;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");
                                    contribuinte.retEventos = retornos;

                                    retorno = "@" + ideStatus.descRetorno + ": " + evtInfoRecEv.idEv;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Outside codes 2 and 3, listed occurrences take priority: the first one is thrown
                // as "codigo-descricao".
                if (statusProc.ocorrencias != null)
                {
                    var erroCodigo = statusProc.ocorrencias;

                    throw new RegraDeNegocioException(string.Format("{0}-{1}", erroCodigo[0].codigo, erroCodigo[0].descricao));
                }
                else
                {
                    // Without occurrences, the code and description are formatted as "Erro:
                    // <code>-<description>". Code 1 is not thrown, so this text reaches Motivo and
                    // the polling loop queries again.
                    retorno = string.Format("Erro: {0}-{1}", statusProc.cdResposta, statusProc.descResposta);

                    if (statusProc.cdResposta != 1)
                        throw new RegraDeNegocioException(retorno);
                }

            }

            // erros follows retorno, so an accepted event's text comes first and any rejection
            // blocks come after it, for example "@X: ID1@Erro:ID2\n 10-x".
            reinf.Motivo = retorno + erros;

            // The raw response code drives ConsultarProcessamentoProtocolo: 1 continues polling,
            // and any other value stops it.
            return statusProc.cdResposta;
        }

        #endregion

        #region [ Métodos de Envio v1 ]

        /// <summary>
        /// Layout 1 send, with the same build, sign, wrap, save and validate steps as layout 2. The
        /// address comes from DefineURL, and the batch uses the v1_05_01 loteEventos shape with a
        /// lower-case id. The send reply already carries the event results, so no protocol polling
        /// happens and no reply file is saved here.
        /// </summary>
        private void EnviarEvento_V1(Reinf reinf, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, bool edicao = false)
        {
            var patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);


            // The address is chosen from the Reinf itself rather than from an environment byte and
            // a separate route.
            string url = WebServiceURL.DefineURL(reinf);

            // Also sets IdLote and every contributor ID, exactly as GerarReinf does for layout 2.
            XmlDocument xmlReq = GerarReinfV1(reinf, edicao);

            XmlDocument xmlAss = AssinarXML.AssinarXml(xmlReq, "evtInfoContri", certificado);

            EnvioLoteEventos.Reinf reinfE = new EnvioLoteEventos.Reinf();
            EnvioLoteEventos.ReinfLoteEventos evtsEnvio = new EnvioLoteEventos.ReinfLoteEventos();
            IList<EnvioLoteEventos.TArquivoeReinf> Eventos = new List<EnvioLoteEventos.TArquivoeReinf>();
            EnvioLoteEventos.TArquivoeReinf Evento = new EnvioLoteEventos.TArquivoeReinf();

            // A one-event batch: the signed root element, with an id equal to the IdLote set
            // during generation.
            Evento.Any = xmlAss.DocumentElement;
            Evento.id = reinf.IdLote.ToString();
            Eventos.Add(Evento);

            evtsEnvio.evento = Eventos.ToArray();
            reinfE.loteEventos = evtsEnvio;

            var xml = Evvavex.Serialization.Xml.XmlHelper.Serialize<EnvioLoteEventos.Reinf>(reinfE);
            // Namespaces are stripped before the batch is saved, validated and sent, as in layout
            // 2.
            xml.LoadXml(xmlHelper.RemoverNameSpaceXML(xml));

            //salva xml envio criado e assinado
            reinf.XmlEnvio = xmlHelper.SalvarXML(xml, patch.Reinf_Envio, xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev1000_env), reinf);

            // The same batch validator as layout 2 is applied to the layout 1 batch.
            ValidarXml.ValidarXMLEnvioLoteContribuinte(xml);
            Transmissao _transmissao = new Transmissao();


            // Synchronous transmission: only the base address is passed, and the reply already
            // holds the final event results.
            var xmlRetorno = _transmissao.Transmitir(xml, certificado, url);

            // Writes Motivo and the per-contributor results directly. reinf is passed by value,
            // which is enough because only its members are changed.
            ProcessarRetorno_V1(reinf, xml, xmlRetorno);

        }

        /// <summary>
        /// Layout 1 event builder, structured like GerarReinf but with the v1_05_01 schema classes;
        /// the first contributor entry supplies both the event id and IdLote.
        /// </summary>
        private XmlDocument GerarReinfV1(Reinf reinf, bool edicao = false)
        {
            var _reinf = new Schemas.v1_05_01.evtInfoContribuinte.Reinf();

            //cria tag evento e passa id
            var evtInfoContri = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContri();
            evtInfoContri.id = reinf.ListaContribuinte[0].ID.ToString();
            reinf.IdLote = evtInfoContri.id.ToString();
            //Insere tag de ideContri 
            evtInfoContri.ideContri = CriarTag_ReinfEvInfoContrilDeContri_V1(reinf);

            //insere tag de ideEvento 
            evtInfoContri.ideEvento = CriarTag_ReinfEvtInfoContriIdeEvento_V1(reinf);

            //Insere Tag de InfoCon Evento
            evtInfoContri.infoContri = CriarTag_ReinfEvtInfoContriInfoContri_V1(reinf, edicao);

            _reinf.evtInfoContri = evtInfoContri;


            var xml = Evvavex.Serialization.Xml.XmlHelper.Serialize<Schemas.v1_05_01.evtInfoContribuinte.Reinf>(_reinf);

            XmlHelper xmlHelper = new XmlHelper();
            xml.LoadXml(xmlHelper.RemoverNameSpaceXML(xml));

            return xml;
        }

        /// <summary>
        /// Layout 1 ideContri, with the same conversions as the layout 2 builder.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriIdeContri CriarTag_ReinfEvInfoContrilDeContri_V1(Reinf reinf)
        {
            var ideContri = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriIdeContri();
            ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
            ideContri.nrInsc = reinf.Contribuinte_nrInscricao.ToString();

            return ideContri;
        }

        /// <summary>
        /// Layout 1 choice between inclusao (edicao false) and alteracao (edicao true), assigned
        /// through the Item member.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContri CriarTag_ReinfEvtInfoContriInfoContri_V1(Reinf reinf, bool edicao = false)
        {


            var _infoContri = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContri();

            //Se edicao = false, Inclusão.
            if (!edicao)
            {
                //Inclusão - evtInfoContri/infoContri/inclusao
                var inclusao = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusao();

                inclusao.idePeriodo = CriarTag_ReinfEvtInfoContriInfoContriInclusaoIdePeriodo_V1(reinf);
                inclusao.infoCadastro = CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastro_V1(reinf);

                _infoContri.Item = inclusao;
            }
            else
            {
                //Alteração evtInfoContri/infoContri/alteracao
                var alteracao = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracao();

                alteracao.idePeriodo = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo_V1(reinf);
                alteracao.infoCadastro = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro_V1(reinf);

                _infoContri.Item = alteracao;
            }

            return _infoContri;
        }

        #region [evtInfoContri/infoContri/inclusao V1]

        #region [ Tags Inclusao ]

        /// <summary>
        /// Layout 1 inclusion period from the first contributor entry; fimValid is set only when
        /// its text is non-empty.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoIdePeriodo CriarTag_ReinfEvtInfoContriInfoContriInclusaoIdePeriodo_V1(Reinf reinf)
        {
            var idePeriodo = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoIdePeriodo();
            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();
            idePeriodo.iniValid = listaContribuinte[0].iniValid.ToString();


            if (!string.IsNullOrEmpty(listaContribuinte[0].fimValid.ToString()))
                idePeriodo.fimValid = listaContribuinte[0].fimValid.ToString();

            return idePeriodo;
        }

        #region [ Tags Alteração ]

        /// <summary>
        /// Layout 1 alteration period, with the same first-entry and fimValid rules as the
        /// inclusion period.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo CriarTag_ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo_V1(Reinf reinf)
        {
            var idePeriodo = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo();
            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();
            idePeriodo.iniValid = listaContribuinte[0].iniValid.ToString();


            if (!string.IsNullOrEmpty(listaContribuinte[0].fimValid.ToString()))
                idePeriodo.fimValid = listaContribuinte[0].fimValid.ToString();

            return idePeriodo;
        }
        #endregion

        /// <summary>
        /// Layout 1 ideEvento; System.Convert.ToByte rejects values above 255 with
        /// OverflowException and non-numeric text with FormatException.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriIdeEvento CriarTag_ReinfEvtInfoContriIdeEvento_V1(Reinf reinf)
        {
            var ideEvento = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriIdeEvento();

            ideEvento.tpAmb = System.Convert.ToByte(reinf.Evento_tipoAmbiente);
            ideEvento.procEmi = System.Convert.ToByte(reinf.Evento_processoEmissao);
            ideEvento.verProc = reinf.Evento_versaoProcesso.ToString();

            return ideEvento;
        }

        #region [ Tags InfoCadastro ]

        /// <summary>
        /// Layout 1 inclusion registration: every entry's ID becomes IdLote and the fields are
        /// reassigned on each pass, so the last entry's values are returned.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastro CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastro_V1(Reinf reinf)
        {
            var infoCadastro = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastro();

            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();

            foreach (var item in listaContribuinte)
            {
                item.ID = reinf.IdLote;


                // Two-digit padding, so a classification of 7 becomes "07".
                infoCadastro.classTrib = ConversorHelper.Int(item.classificacaoTributaria).ToString("00");

                infoCadastro.indEscrituracao = ConversorHelper.Byte(item.indicativoEscrituracao);

                infoCadastro.indDesoneracao = ConversorHelper.Byte(item.indicativoDesoneracao);

                infoCadastro.indAcordoIsenMulta = ConversorHelper.Byte(item.indicativoAcordoIsencaoMulta);

                //Alteração chamado 32294
                //Cadastro indSitPJ indicativo da situação PJ 0 - Normal  1 – Em recuperação judicial, nas hipóteses admitidas nas normas de direito falimentar e de recuperação de empresas
                if (reinf.Contribuinte_tipoInscricao == (int)TipoInscricao.CNPJ)
                {
                    // indSitPJ is written only for CNPJ inscriptions, through the serializer's
                    // Specified companion flag.
                    infoCadastro.indSitPJSpecified = true;
                    infoCadastro.indSitPJ = ConversorHelper.Byte(item.indicativoSituacaoPJ);
                }
                else
                {
                    infoCadastro.indSitPJSpecified = false;
                }

                infoCadastro.contato = CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato_V1(item);

                infoCadastro.softHouse = CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse_V1(item);



            }

            return infoCadastro;
        }

        #region [ Tags ideContato ]

        /// <summary>
        /// Layout 1 inclusion contact, with the same ordered checks; the landline needs at least 10
        /// characters including the area code.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato_V1(CadastroContribuinte contribuinte)
        {
            var ideContato = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato();

            if (string.IsNullOrEmpty(contribuinte.Contato_nomeContato.ToString()))
                throw new RegraDeNegocioException("Não informado o Nome do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_cpfContato.ToString()))
                throw new RegraDeNegocioException("Não informado o CPF do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_foneFixo.ToString()))
                throw new RegraDeNegocioException("Não informado o Telefone do Contador");

            if (contribuinte.Contato_foneFixo.ToString().Length < 10)
                throw new RegraDeNegocioException("Telefone Contador precisar ter no minimo 10 caracteres contando com DDD");

            ideContato.nmCtt = contribuinte.Contato_nomeContato.ToString();
            ideContato.cpfCtt = contribuinte.Contato_cpfContato.ToString();
            ideContato.foneFixo = contribuinte.Contato_foneFixo.ToString();
            ideContato.foneCel = contribuinte.Contato_foneCelular.ToString();
            ideContato.email = contribuinte.Contato_email.ToString();

            return ideContato;
        }
        #endregion

        /// <summary>
        /// Layout 1 alteration contact, with checks identical to the inclusion contact.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato_V1(CadastroContribuinte contribuinte)
        {
            var ideContato = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato();

            if (string.IsNullOrEmpty(contribuinte.Contato_nomeContato.ToString()))
                throw new RegraDeNegocioException("Não informado o Nome do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_cpfContato.ToString()))
                throw new RegraDeNegocioException("Não informado o CPF do Contador da Empresa");

            if (string.IsNullOrEmpty(contribuinte.Contato_foneFixo.ToString()))
                throw new RegraDeNegocioException("Não informado o Telefone do Contador");

            if (contribuinte.Contato_foneFixo.ToString().Length < 10)
                throw new RegraDeNegocioException("Telefone Contador precisar ter no minimo 10 caracteres contando com DDD");

            ideContato.nmCtt = contribuinte.Contato_nomeContato.ToString();
            ideContato.cpfCtt = contribuinte.Contato_cpfContato.ToString();
            ideContato.foneFixo = contribuinte.Contato_foneFixo.ToString();
            ideContato.foneCel = contribuinte.Contato_foneCelular.ToString();
            ideContato.email = contribuinte.Contato_email.ToString();

            return ideContato;
        }


        #region [ Tags SoftHouse ]

        /// <summary>
        /// Layout 1 inclusion software house; the array always holds one entry.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse[] CriarTag_ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse_V1(CadastroContribuinte contribuinte)
        {
            IList<Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse> SoftHouses = new List<Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse>();

            var softHouse = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse();

            softHouse.cnpjSoftHouse = contribuinte.Software_cnpjSoftwareHouse.ToString();
            softHouse.nmRazao = contribuinte.Software_nomeRazao.ToString();
            softHouse.nmCont = contribuinte.Software_nomeContato.ToString();
            softHouse.telefone = contribuinte.Software_telefone.ToString();
            softHouse.email = contribuinte.Software_email.ToString();

            SoftHouses.Add(softHouse);


            return SoftHouses.ToArray();
        }

        #endregion

        #endregion

        #endregion

        #endregion

        /// <summary>
        /// Layout 1 alteration software house; the array always holds one entry.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse[] CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse_V1(CadastroContribuinte contribuinte)
        {
            IList<Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse> SoftHouses = new List<Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse>();

            var softHouse = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse();

            softHouse.cnpjSoftHouse = contribuinte.Software_cnpjSoftwareHouse.ToString();
            softHouse.nmRazao = contribuinte.Software_nomeRazao.ToString();
            softHouse.nmCont = contribuinte.Software_nomeContato.ToString();
            softHouse.telefone = contribuinte.Software_telefone.ToString();
            softHouse.email = contribuinte.Software_email.ToString();

            SoftHouses.Add(softHouse);


            return SoftHouses.ToArray();
        }

        /// <summary>
        /// Layout 1 alteration registration, with the same per-entry ID, formatting and CNPJ rules
        /// as the inclusion builder.
        /// </summary>
        private Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro_V1(Reinf reinf)
        {
            var infoCadastro = new Schemas.v1_05_01.evtInfoContribuinte.ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro();

            List<CadastroContribuinte> listaContribuinte = reinf.ListaContribuinte.Select(lista => lista).ToList();

            foreach (var item in listaContribuinte)
            {

                item.ID = reinf.IdLote;


                infoCadastro.classTrib = ConversorHelper.Int(item.classificacaoTributaria).ToString("00");

                infoCadastro.indEscrituracao = ConversorHelper.Byte(item.indicativoEscrituracao);

                infoCadastro.indDesoneracao = ConversorHelper.Byte(item.indicativoDesoneracao);

                infoCadastro.indAcordoIsenMulta = ConversorHelper.Byte(item.indicativoAcordoIsencaoMulta);

                //Alteração chamado 32294
                //Cadastro indSitPJ indicativo da situação PJ 0 - Normal  1 – Em recuperação judicial, nas hipóteses admitidas nas normas de direito falimentar e de recuperação de empresas
                if (reinf.Contribuinte_tipoInscricao == (int)TipoInscricao.CNPJ)
                {
                    infoCadastro.indSitPJSpecified = true;
                    infoCadastro.indSitPJ = ConversorHelper.Byte(item.indicativoSituacaoPJ);
                }
                else
                {
                    infoCadastro.indSitPJSpecified = false;
                }

                infoCadastro.contato = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato_V1(item);


                infoCadastro.softHouse = CriarTag_ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse_V1(item);
            }

            return infoCadastro;
        }

        /// <summary>
        /// Reads the layout 1 send reply. Failures here are raised as plain Exception or
        /// ApplicationException, which EnviarEvento does not catch, so they reach the caller
        /// instead of Motivo. On success Motivo is set from retorno, which only holds text written
        /// by the per-event branches.
        /// </summary>
        private void ProcessarRetorno_V1(Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            var retorno = "";
            if (xmlRetorno.InnerXml.ToString() == string.Empty)
            {
                // An empty reply throws an Exception whose message is the still-empty retorno.
                throw new Exception(retorno);
            }

            Jalritor.EFDReinf.UtilReinf.XmlHelper xmlHelper = new UtilReinf.XmlHelper();
            Schemas.v1_05_01.retornoLoteEventos.Reinf retornoLote = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v1_05_01.retornoLoteEventos.Reinf>(xmlRetorno);

            Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos retLote = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventos();
            retLote = retornoLote.retornoLoteEventos;
            Schemas.v1_05_01.retornoLoteEventos.TStatus statusProc = new Schemas.v1_05_01.retornoLoteEventos.TStatus();
            statusProc = retLote.status;

            // Batch status "0", compared as text, is the only status whose events are read.
            if (statusProc.cdStatus == "0")
            {
                Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos retornoEventos = new Schemas.v1_05_01.retornoLoteEventos.ReinfRetornoLoteEventosRetornoEventos();
                retornoEventos = retLote.retornoEventos;

                List<Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf> lstEventos = new List<Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf>();

                if (retornoEventos.evento.Count() > 0)
                {
                    lstEventos = retornoEventos.evento.ToList();

                    if (lstEventos.Count > 0)
                    {
                        foreach (Schemas.v1_05_01.retornoLoteEventos.TArquivoReinf detEventos in lstEventos)
                        {
                            // Each event reply is the Any element of its entry, reloaded into its
                            // own document so it can be searched and deserialized.
                            XmlElement eventoXML = detEventos.Any;

                            XmlDocument retEvento = new XmlDocument();
                            retEvento.LoadXml(eventoXML.OuterXml);

                            if (retEvento.GetElementsByTagName("evtTotal").Count > 0)
                            {
                                Schemas.v1_05_01.retornoTotalizadorEvento.Reinf retEvtTot = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Schemas.v1_05_01.retornoTotalizadorEvento.Reinf>(retEvento);


                                Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal evtTotal = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotal();
                                evtTotal = retEvtTot.evtTotal;

                                Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno ideRecRetorno = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalIdeRecRetorno();
                                ideRecRetorno = evtTotal.ideRecRetorno;

                                Schemas.v1_05_01.retornoTotalizadorEvento.TStatus ideStatus = new Schemas.v1_05_01.retornoTotalizadorEvento.TStatus();
                                ideStatus = ideRecRetorno.ideStatus;

                                // cdRetorno 1 joins the occurrences as "code-description" lines
                                // and appends them to retorno prefixed by "Erro:<id>", without the
                                // "@" used by layout 2.
                                if (ideStatus.cdRetorno == 1)
                                {
                                    List<Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias> erro = new List<Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias>();
                                    erro = ideStatus.regOcorrs.ToList();

                                    string mensagens = "";

                                    foreach (Schemas.v1_05_01.retornoTotalizadorEvento.TRegistroOcorrencias ret in erro)
                                    {
                                        if (!string.IsNullOrEmpty(mensagens)) mensagens += "\n";
                                        mensagens += string.Format("{0}-{1}", ret.codResp, ret.dscResp);
                                    }

                                    if (mensagens.Length > 0)
                                        retorno += "Erro:" + detEventos.id.ToString() + "\n " + mensagens;

                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = evtTotal.infoRecEv;

                                    var contribuinte = reinf.ListaContribuinte.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    // Layout 1 fragments are located by the lower-case id
                                    // attribute.
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");
                                    contribuinte.retEventos = retornos;
                                }
                                else if (ideStatus.cdRetorno == 0)
                                {
                                    // cdRetorno 0 replaces retorno with the bare description,
                                    // discarding any error text gathered from earlier events.
                                    retorno = ideStatus.descRetorno;
                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = evtTotal.infoRecEv;

                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTot = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();

                                    infoTot = evtTotal.infoTotal;


                                    var contribuinte = reinf.ListaContribuinte.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.dhProcess = evtInfoRecEv.dhProcess;
                                    retornos.hash = evtInfoRecEv.hash;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    // Here the base receipt number comes from infoTotal and is
                                    // read only when that block exists, whereas layout 2 takes it
                                    // from infoRecEv.
                                    if (infoTot != null)
                                    {
                                        retornos.nrRecArqBase = infoTot.nrRecArqBase;
                                    }
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");
                                    contribuinte.retEventos = retornos;
                                }
                                else if (ideStatus.cdRetorno == 2)
                                {
                                    // cdRetorno 2 also sets retorno to the bare description and
                                    // records the entry protocol number.
                                    retorno = ideStatus.descRetorno;
                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv evtInfoRecEv = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoRecEv();
                                    evtInfoRecEv = evtTotal.infoRecEv;

                                    Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal infoTot = new Schemas.v1_05_01.retornoTotalizadorEvento.ReinfEvtTotalInfoTotal();

                                    infoTot = evtTotal.infoTotal;


                                    var contribuinte = reinf.ListaContribuinte.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));

                                    Retornos retornos = new Retornos();
                                    retornos.codRetorno = ideStatus.cdRetorno;
                                    retornos.dhProcess = evtInfoRecEv.dhProcess;
                                    retornos.hash = evtInfoRecEv.hash;
                                    retornos.tpEv = evtInfoRecEv.tpEv;
                                    retornos.nrProtEnt = evtInfoRecEv.nrProtEntr;
                                    retornos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "id");
                                    retornos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "id");
                                    contribuinte.retEventos = retornos;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Any other batch status throws: the first listed occurrence when there are any,
                // otherwise the status description.
                if (statusProc.dadosRegistroOcorrenciaLote != null)
                {
                    var erroCodigo = statusProc.dadosRegistroOcorrenciaLote;

                    throw new ApplicationException(string.Format("{0}-{1}", erroCodigo[0].codigo, erroCodigo[0].descricao));

                }
                else
                {
                    throw new ApplicationException(statusProc.descRetorno);
                }

            }

            // Motivo receives the last description or the accumulated error text; it stays empty
            // when no event result reached the branches above.
            reinf.Motivo = retorno;
        }

        #endregion

    }
}
