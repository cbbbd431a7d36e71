/*
 * Chooses the provider-specific handler for one NFSe and runs a webservice operation through it.
 * The constructor checks the note, loads its service configuration with
 * ServicosNFSe.CarregaServicoNFSe, builds the file paths from the issue date and save path, and
 * rejects a missing configuration or an expired certificate. After that, every later call can read
 * the four fields without more checks. Each of the five operation methods switches on the
 * configured Provedor, creates a new handler from that provider's namespace and gives it the same
 * service, note, certificate and paths. A provider with no case in a given switch reaches that
 * switch's default, which throws NFSeCustomException.
 */
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;
using System;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    /// <summary>
    /// Holds the context of one note, fixed at construction, and dispatches operations on it. No
    /// method here reassigns the fields, so one instance can run several operations in turn, for
    /// example Transmitir and then Consultar_SituacaoLote, and each operation sees the same
    /// service, note, certificate and paths.
    /// </summary>
    internal class ServicosNFSeFactory
    {
        /// <summary>
        /// Service configuration loaded for the note in the constructor. Its Provedor picks the
        /// handler in every operation. In Cancelar_NFSe, its ServicoCancelamentoNaoImplementado
        /// flag can block cancellation before the switch runs. It is passed to each handler
        /// unchanged.
        /// </summary>
        protected SIS_ServicoNFSe _servicoNFSe;
        /// <summary>
        /// The note being worked on; the constructor guarantees it is non-null. Most handlers
        /// receive it as an argument to their operation method. The IMA_2_03, Centi_2_0, Ginfes_1_0
        /// and SigIss_1_03 handlers receive it through their constructor instead.
        /// </summary>
        protected CAD_NFSe _nfse;
        /// <summary>
        /// Certificate given to every handler. The constructor reads its expiration date, so a null
        /// certificate cannot get past construction. A certificate whose expiration falls before
        /// the current time is refused there.
        /// </summary>
        protected X509Certificate2 _certificado;
        /// <summary>
        /// File locations built once from the note's issue date and save path. Every operation
        /// passes this same instance to its handler, so all handlers for one note get identical
        /// path information.
        /// </summary>
        protected Path_Arquivos _pathArquivos;

        #region Construtor
        /// <summary>
        /// Construtor para realizar serviços da NFSe
        /// </summary>
        /// <param name="nfse">Entidade com as informações da NFSe a ser manipulada</param>
        /// <param name="certificado">certificado digital a ser usado para conexão segura com os webservices da NFSe</param>
        internal ServicosNFSeFactory(CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Checked before anything else because the Path_Arquivos construction below reads
            // nfse.DataEmissao and nfse.Path_Salvar. This check turns a null note into the custom
            // exception with a readable message instead of a null dereference.
            if (nfse == null)
                throw new NFSeCustomException("Não foi informada uma NFSe.");

            // A ServicosNFSe instance is created only to load the configuration that matches this
            // note. It is held in a local and not kept after the constructor.
            ServicosNFSe servicoNFSe = new ServicosNFSe();
            // The result may be null. That case is tested only after the paths and fields are
            // assigned, and before the certificate test, so an unconfigured service is reported
            // ahead of an expired certificate.
            _servicoNFSe = servicoNFSe.CarregaServicoNFSe(nfse);
            // Built before the configuration null check, so the Path_Arquivos constructor runs
            // even for a note whose service turns out to be unconfigured. Any exception it throws
            // would surface before the configuration message.
            _pathArquivos = new Path_Arquivos(nfse.DataEmissao, nfse.Path_Salvar);
            _nfse = nfse;
            _certificado = certificado;

            // Every operation method reads _servicoNFSe.Provedor, and Cancelar_NFSe also reads its
            // flag. Construction therefore stops here when no configuration was loaded, so no
            // method can run on a null service.
            if (_servicoNFSe == null)
                throw new NFSeCustomException("Serviço não configurado");

            // Runs last among the checks. The expiration string is converted with the Date()
            // extension and compared with DateTime.Now; an earlier value means the certificate is
            // expired. This throws a plain Exception, not NFSeCustomException, with the expiration
            // string in the message. A caller that catches only NFSeCustomException will not catch
            // it.
            if (_certificado.GetExpirationDateString().Date() < DateTime.Now)
                throw new Exception(string.Format("Certificado Vencido em {0}", _certificado.GetExpirationDateString()));
        }
        #endregion

        #region Transmitir NFSe
        /// <summary>
        /// Sends the note through the configured provider's TransmitirNFSe handler. This switch and
        /// the one in Cancelar_NFSe are the two that name every provider appearing anywhere in this
        /// class. Nothing is returned, so the outcome is left to the handler and to any exception
        /// it raises.
        /// </summary>
        internal void Transmitir()
        {
            // A new handler is built on each call and dropped afterwards; nothing is cached, so
            // two Transmitir calls create two handlers. For example, with Provedor Betha_2_02 the
            // call becomes new Betha_2_02.TransmitirNFSe(_servicoNFSe), followed by
            // Transmitir_NFSe(_nfse, _certificado, _pathArquivos).
            switch (_servicoNFSe.Provedor)
            {
                // AmbienteNacional is handled here, in Consultar_SituacaoLote and in
                // Cancelar_NFSe. It has no case in Consultar_LoteRPS or Consultar_NFSePorRPS, so
                // those two calls end in their default exception for it.
                case Provedor.AmbienteNacional:
                    new AmbienteNacional.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Thema_1_0:
                    new Thema_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_1_0:
                    new Pronim_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SpeedGov_1_0:
                    new SpeedGov_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.BHISS_1_0:
                    new BHISS_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaCarioca_1_0:
                    new NotaCarioca_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // Digifred_2_2 has cases in all five operations, and each builds a handler,
                // including a working cancellation handler.
                case Provedor.Digifred_2_2:
                    new Digifred_2_2.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abase_2_01:
                    new Abase_2_01.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Asten_2_02:
                    new Asten_2_02.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse , _certificado, _pathArquivos);
                    break;                
                case Provedor.Betha_2_02:
                    new Betha_2_02.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_02:
                    new Pronim_2_02.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_1_0:
                    new IssNet_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_02:
                    new IssWeb_2_02.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Infisc_1_1:
                    new Infisc_1_1.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Isse_2_01:
                    new Isse_2_01.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Publica_1_0:
                    new Publica_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_03:
                    new Pronim_2_03.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaRecife_1_0:
                    new NotaRecife_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // DataSmart_2_01 can transmit, query by RPS and cancel. It has no case in either
                // batch query, so Consultar_SituacaoLote and Consultar_LoteRPS throw their default
                // messages for it.
                case Provedor.DataSmart_2_01:
                    new DataSmart_2_01.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Safeweb_2_0:
                    new Safeweb_2_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abaco_1_0:
                    new Abaco_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Tecnos_1_0:
                    new Tecnos_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Citta_2_03:
                    new Citta_2_03.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // DBSeller_1_0 transmits and runs all three queries through its own namespace. Its
                // cancellation case throws the portal message instead of building a handler.
                case Provedor.DBSeller_1_0:
                    new DBSeller_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IPM_1_0:
                    new IPM_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // The enum member IPM_2_4 dispatches to the IPM_2_04 namespace, so searching for
                // one spelling will not find the other. This provider and IPM_1_0 have cases in
                // the status query but none in Consultar_LoteRPS or Consultar_NFSePorRPS.
                case Provedor.IPM_2_4:
                    new IPM_2_04.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // Enum member SYSTEMPRO_2_01 dispatches to the SystemPro_2_01 namespace, and
                // ISSONLINE_4R_2_0 below dispatches to IssOnline_4R_2_0. The casing differs
                // between the enum and the namespaces.
                case Provedor.SYSTEMPRO_2_01:
                    new SystemPro_2_01.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.ISSONLINE_4R_2_0:
                    new IssOnline_4R_2_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // GEFISCO_1_0 has cases for transmitting, querying by RPS and cancelling, but none
                // in the two batch queries. NotaGoiania_2_0, TcheInfo_2_04 and Megasoft_2_02
                // further down share that coverage.
                case Provedor.GEFISCO_1_0:
                    new GEFISCO_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssDSF_1_0:
                    new IssDSF_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Conam_2_0:
                    new Conam_2_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // In Cancelar_NFSe this provider's case throws the portal message instead of
                // creating a handler. Of the five operations, it reaches a handler only through
                // Transmitir and Consultar_NFSePorRPS.
                case Provedor.NotaGoiania_2_0:
                    new NotaGoiania_2_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.TcheInfo_2_04:
                    new TcheInfo_2_04.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_1_0:
                    new WebISS_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssCuritiba_1_0:
                    new IssCuritiba_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssSJP_1_0:
                    new IssSJP_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // Megasoft_2_02 has the same coverage as NotaGoiania_2_0: a handler only for
                // transmitting and querying by RPS, and the portal message on cancellation.
                case Provedor.Megasoft_2_02:
                    new Megasoft_2_02.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Coplan_2_02:
                    new Coplan_2_02.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_2_02:
                    new WebISS_2_02.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SigCorp_2_04:
                    new SigCorp_2_04.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.EL_2_04:
                    new EL_2_04.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_2_04:
                    new IssNet_2_04.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_01:
                    new IssWeb_2_01.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_2_04:
                    new DBSeller_2_04.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Agile_1_0:
                    new Agile_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Softplan_1_0:
                    new Softplan_1_0.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Equiplano_1_00:
                    new Equiplano_1_00.TransmitirNFSe(_servicoNFSe).Transmitir_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // The four providers from here on use a second calling style. The handler takes
                // service, note, certificate and paths in its constructor, in that order, and
                // Transmitir_NFSe is called with no arguments. IMA_2_03, Centi_2_0, Ginfes_1_0 and
                // SigIss_1_03 use this style in all five operations.
                case Provedor.IMA_2_03:
                    new IMA_2_03.TransmitirNFSe(_servicoNFSe,_nfse,_certificado,_pathArquivos).Transmitir_NFSe();
                    break;
                case Provedor.Centi_2_0:
                    new Centi_2_0.TransmitirNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Transmitir_NFSe();
                    break;
                case Provedor.Ginfes_1_0:
                    // Same style for Ginfes_1_0. For example, a note configured for it builds
                    // Ginfes_1_0.TransmitirNFSe with all four fields and then calls
                    // Transmitir_NFSe() on it.
                    new Ginfes_1_0.TransmitirNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Transmitir_NFSe();
                    break;
                case Provedor.SigIss_1_03:
                    new SigIss_1_03.TransmitirNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Transmitir_NFSe();
                    break;
                // Any Provedor value without a case above ends here. Each operation's default has
                // its own message, so the text tells the caller which operation had no handler for
                // the provider.
                default:
                    throw new NFSeCustomException("Serviço para transmitir a NFSe não configurado");
            }
        }
        #endregion

        #region Consultar situação do lote
        /// <summary>
        /// Asks the provider for the processing status of a submitted batch. This switch leaves out
        /// DataSmart_2_01, GEFISCO_1_0, NotaGoiania_2_0, TcheInfo_2_04 and Megasoft_2_02, which
        /// Transmitir handles, so for those providers this call always ends in the default
        /// exception.
        /// </summary>
        internal void Consultar_SituacaoLote()
        {
            // Like Transmitir, it builds a new handler per call rather than reusing one. Apart
            // from the four fields, no state passes between operations through this class.
            switch (_servicoNFSe.Provedor)
            {
                // AmbienteNacional's handler class here is ConsultarNFSe, while every other
                // provider in this switch uses ConsultasNFSe. This is also the only query method
                // with an AmbienteNacional case.
                case Provedor.AmbienteNacional:
                    new AmbienteNacional.ConsultarNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Thema_1_0:
                    new Thema_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_1_0:
                    new Pronim_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SpeedGov_1_0:
                    new SpeedGov_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.BHISS_1_0:
                    new BHISS_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaCarioca_1_0:
                    new NotaCarioca_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Digifred_2_2:
                    new Digifred_2_2.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abase_2_01:
                    new Abase_2_01.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Asten_2_02:
                    new Asten_2_02.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Betha_2_02:
                    new Betha_2_02.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_02:
                    new Pronim_2_02.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_1_0:
                    new IssNet_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_02:
                    new IssWeb_2_02.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Infisc_1_1:
                    new Infisc_1_1.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Isse_2_01:
                    new Isse_2_01.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Publica_1_0:
                    new Publica_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_03:
                    new Pronim_2_03.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaRecife_1_0:
                    new NotaRecife_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Safeweb_2_0:
                    new Safeweb_2_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abaco_1_0:
                    new Abaco_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Tecnos_1_0:
                    new Tecnos_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Citta_2_03:
                    new Citta_2_03.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_1_0:
                    new DBSeller_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IPM_1_0:
                    new IPM_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                // IPM_2_4 again dispatches to the IPM_2_04 namespace. Both IPM providers appear in
                // this query but in neither of the other two.
                case Provedor.IPM_2_4:
                    new IPM_2_04.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.ISSONLINE_4R_2_0:
                    new IssOnline_4R_2_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SYSTEMPRO_2_01:
                    new SystemPro_2_01.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssDSF_1_0:
                    new IssDSF_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Conam_2_0:
                    new Conam_2_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_1_0:
                    new WebISS_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssCuritiba_1_0:
                    new IssCuritiba_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssSJP_1_0:
                    new IssSJP_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Coplan_2_02:
                    new Coplan_2_02.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_2_02:
                    new WebISS_2_02.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SigCorp_2_04:
                    new SigCorp_2_04.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.EL_2_04:
                    new EL_2_04.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_2_04:
                    new IssNet_2_04.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_01:
                    new IssWeb_2_01.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_2_04:
                    new DBSeller_2_04.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Agile_1_0:
                    new Agile_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Softplan_1_0:
                    new Softplan_1_0.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break; 
                case Provedor.Equiplano_1_00:
                    new Equiplano_1_00.ConsultasNFSe(_servicoNFSe).Consultar_SituacaoLote(_nfse, _certificado, _pathArquivos);
                    break;
                // Same four-argument constructor style as in Transmitir: note, certificate and
                // paths go to the constructor, and Consultar_SituacaoLote is called with no
                // arguments.
                case Provedor.IMA_2_03:
                    new IMA_2_03.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_SituacaoLote();
                    break;
                case Provedor.Centi_2_0:
                    new Centi_2_0.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_SituacaoLote();
                    break;
                case Provedor.Ginfes_1_0:
                    new Ginfes_1_0.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_SituacaoLote();
                    break;
                case Provedor.SigIss_1_03:
                    new SigIss_1_03.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_SituacaoLote();
                    break;
                // Also reached by the five providers that transmit but have no status query here.
                // For example, a note configured for TcheInfo_2_04 throws this message.
                default:
                    throw new NFSeCustomException("Serviço para consultar situação lote não configurado");
            }
        }
        #endregion

        #region Consultar Lote RPS
        /// <summary>
        /// Asks the provider for the result of a whole RPS batch. Compared with Transmitir, this
        /// switch has no case for AmbienteNacional, DataSmart_2_01, IPM_1_0, IPM_2_4, GEFISCO_1_0,
        /// NotaGoiania_2_0, TcheInfo_2_04 or Megasoft_2_02, so those eight providers reach the
        /// default.
        /// </summary>
        internal void Consultar_LoteRPS()
        {
            // The providers here are those of Consultar_SituacaoLote minus AmbienteNacional and
            // the two IPM providers. Each case builds the same per-provider ConsultasNFSe class
            // the status query uses and calls Consultar_LoteRPS on it.
            switch (_servicoNFSe.Provedor)
            {                
                case Provedor.Thema_1_0:
                    new Thema_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_1_0:
                    new Pronim_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SpeedGov_1_0:
                    new SpeedGov_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.BHISS_1_0:
                    new BHISS_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaCarioca_1_0:
                    new NotaCarioca_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Digifred_2_2:
                    new Digifred_2_2.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abase_2_01:
                    new Abase_2_01.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Asten_2_02:
                    new Asten_2_02.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Betha_2_02:
                    new Betha_2_02.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_02:
                    new Pronim_2_02.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_1_0:
                    new IssNet_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_02:
                    new IssWeb_2_02.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Infisc_1_1:
                    new Infisc_1_1.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Isse_2_01:
                    new Isse_2_01.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Publica_1_0:
                    new Publica_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_03:
                    new Pronim_2_03.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaRecife_1_0:
                    new NotaRecife_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Safeweb_2_0:
                    new Safeweb_2_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abaco_1_0:
                    new Abaco_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Tecnos_1_0:
                    new Tecnos_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Citta_2_03:
                    new Citta_2_03.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_1_0:
                    new DBSeller_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                // ISSONLINE_4R_2_0 and SYSTEMPRO_2_01 appear in the opposite order from
                // Transmitir. Case order in a C# switch does not affect which case runs.
                case Provedor.ISSONLINE_4R_2_0:
                    new IssOnline_4R_2_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SYSTEMPRO_2_01:
                    new SystemPro_2_01.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssDSF_1_0:
                    new IssDSF_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Conam_2_0:
                    new Conam_2_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_1_0:
                    new WebISS_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssCuritiba_1_0:
                    new IssCuritiba_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssSJP_1_0:
                    new IssSJP_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Coplan_2_02:
                    new Coplan_2_02.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_2_02:
                    new WebISS_2_02.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SigCorp_2_04:
                    new SigCorp_2_04.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.EL_2_04:
                    new EL_2_04.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_2_04:
                    new IssNet_2_04.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_01:
                    new IssWeb_2_01.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_2_04:
                    new DBSeller_2_04.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Agile_1_0:
                    new Agile_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Softplan_1_0:
                    new Softplan_1_0.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Equiplano_1_00:
                    new Equiplano_1_00.ConsultasNFSe(_servicoNFSe).Consultar_LoteRPS(_nfse, _certificado, _pathArquivos);
                    break;
                // Four-argument style again. The handler gets all context through its constructor
                // and Consultar_LoteRPS takes none.
                case Provedor.IMA_2_03:
                    new IMA_2_03.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_LoteRPS();
                    break;
                case Provedor.Centi_2_0:
                    new Centi_2_0.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_LoteRPS();
                    break;
                case Provedor.Ginfes_1_0:
                    new Ginfes_1_0.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_LoteRPS();
                    break;                
                case Provedor.SigIss_1_03:
                    new SigIss_1_03.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_LoteRPS();
                    break;
                // AmbienteNacional, both IPM providers and the five transmit-only providers end
                // here. For example, Provedor IPM_1_0 throws this operation's lot-RPS message.
                default:
                    throw new NFSeCustomException("Serviço para consultar lote RPS não configurado");
            }
        }
        #endregion

        #region Consultar por RPS
        /// <summary>
        /// Looks up the issued note by its RPS. This switch covers every provider Transmitir covers
        /// except AmbienteNacional, IPM_1_0 and IPM_2_4. That makes it the only query with cases
        /// for DataSmart_2_01, GEFISCO_1_0, NotaGoiania_2_0, TcheInfo_2_04 and Megasoft_2_02.
        /// </summary>
        internal void Consultar_NFSePorRPS()
        {
            // The handlers are the per-provider ConsultasNFSe classes that the batch queries also
            // build, each created anew for this call.
            switch (_servicoNFSe.Provedor)
            {                
                case Provedor.Thema_1_0:
                    new Thema_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_1_0:
                    new Pronim_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SpeedGov_1_0:
                    new SpeedGov_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.BHISS_1_0:
                    new BHISS_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaCarioca_1_0:
                    new NotaCarioca_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Digifred_2_2:
                    new Digifred_2_2.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abase_2_01:
                    new Abase_2_01.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Asten_2_02:
                    new Asten_2_02.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Betha_2_02:
                    new Betha_2_02.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_02:
                    new Pronim_2_02.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_1_0:
                    new IssNet_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_02:
                    new IssWeb_2_02.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Infisc_1_1:
                    new Infisc_1_1.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Isse_2_01:
                    new Isse_2_01.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Publica_1_0:
                    new Publica_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_03:
                    new Pronim_2_03.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaRecife_1_0:
                    new NotaRecife_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                // DataSmart_2_01 reaches a query handler only here. Its ConsultasNFSe is used for
                // this lookup but not for the batch queries.
                case Provedor.DataSmart_2_01:
                    new DataSmart_2_01.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Safeweb_2_0:
                    new Safeweb_2_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abaco_1_0:
                    new Abaco_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Tecnos_1_0:
                    new Tecnos_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Citta_2_03:
                    new Citta_2_03.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_1_0:
                    new DBSeller_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SYSTEMPRO_2_01:
                    new SystemPro_2_01.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.ISSONLINE_4R_2_0:
                    new IssOnline_4R_2_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                // GEFISCO_1_0, like NotaGoiania_2_0, TcheInfo_2_04 and Megasoft_2_02 below, has
                // this lookup as its only query case.
                case Provedor.GEFISCO_1_0:
                    new GEFISCO_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssDSF_1_0:
                    new IssDSF_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Conam_2_0:
                    new Conam_2_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaGoiania_2_0:
                    new NotaGoiania_2_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.TcheInfo_2_04:
                    new TcheInfo_2_04.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_1_0:
                    new WebISS_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssCuritiba_1_0:
                    new IssCuritiba_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssSJP_1_0:
                    new IssSJP_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Megasoft_2_02:
                    new Megasoft_2_02.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Coplan_2_02:
                    new Coplan_2_02.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_2_02:
                    new WebISS_2_02.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SigCorp_2_04:
                    new SigCorp_2_04.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.EL_2_04:
                    new EL_2_04.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_2_04:
                    new IssNet_2_04.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_01:
                    new IssWeb_2_01.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_2_04:
                    new DBSeller_2_04.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Agile_1_0:
                    new Agile_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Softplan_1_0:
                    new Softplan_1_0.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Equiplano_1_00:
                    new Equiplano_1_00.ConsultasNFSe(_servicoNFSe).Consultar_NFSePorRPS(_nfse, _certificado, _pathArquivos);
                    break;
                // Four-argument style again. Consultar_NFSePorRPS is called with no arguments
                // because the handler already received the note, certificate and paths.
                case Provedor.IMA_2_03:
                    new IMA_2_03.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_NFSePorRPS();
                    break;
                case Provedor.Centi_2_0:
                    new Centi_2_0.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_NFSePorRPS();
                    break;
                case Provedor.Ginfes_1_0:
                    new Ginfes_1_0.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_NFSePorRPS();
                    break;                
                case Provedor.SigIss_1_03:
                    new SigIss_1_03.ConsultasNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Consultar_NFSePorRPS();
                    break;
                // For AmbienteNacional, IPM_1_0 or IPM_2_4 this lookup ends here with this
                // operation's own message, although those providers do have a status query.
                default:
                    throw new NFSeCustomException("Serviço para consultar NFSe por RPS não configurado");
            }
        }
        #endregion

        #region Cancelar NFSe
        /// <summary>
        /// Cancels the issued note through the provider's CancelarNFSe handler. Two gates come
        /// before any handler. The configuration flag is checked for every provider. In addition,
        /// six providers have a case that throws the same portal message instead of creating a
        /// handler.
        /// </summary>
        internal void Cancelar_NFSe()
        {
            // Checked before the switch, so a configuration with the flag set blocks cancellation
            // even for a provider that has a handler below. For example, a Betha_2_02
            // configuration with the flag set throws here and never builds
            // Betha_2_02.CancelarNFSe.
            if (_servicoNFSe.ServicoCancelamentoNaoImplementado)
                throw new NFSeCustomException("Para cancelar a NFSe é necessário acessar o portal da NFSe, pois o mesmo não disponibiliza o serviço via webservice.");

            // Covers the same providers as Transmitir. A throw ends its case section, so the
            // throwing cases need no break and cannot fall into the next case.
            switch (_servicoNFSe.Provedor)
            {
                // AmbienteNacional cancels with the same single-argument constructor style it uses
                // for transmission and for its status query.
                case Provedor.AmbienteNacional:
                    new AmbienteNacional.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Thema_1_0:
                    new Thema_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_1_0:
                    new Pronim_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SpeedGov_1_0:
                    new SpeedGov_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.BHISS_1_0:
                    new BHISS_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaCarioca_1_0:
                    new NotaCarioca_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Digifred_2_2:
                    new Digifred_2_2.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abase_2_01:
                    new Abase_2_01.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Asten_2_02:
                    new Asten_2_02.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Betha_2_02:
                    new Betha_2_02.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_02:
                    new Pronim_2_02.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_1_0:
                    new IssNet_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_02:
                    new IssWeb_2_02.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Infisc_1_1:
                    new Infisc_1_1.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Isse_2_01:
                    new Isse_2_01.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Publica_1_0:
                    new Publica_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Pronim_2_03:
                    new Pronim_2_03.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaRecife_1_0:
                    new NotaRecife_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DataSmart_2_01:
                    new DataSmart_2_01.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Safeweb_2_0:
                    new Safeweb_2_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Abaco_1_0:
                    new Abaco_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Tecnos_1_0:
                    new Tecnos_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Citta_2_03:
                    new Citta_2_03.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_1_0:
                    // Thrown whatever the configuration flag says, so DBSeller_1_0 can never reach
                    // a cancellation handler. DBSeller_2_04 has its own cancellation handler
                    // further down.
                    throw new NFSeCustomException("Para cancelar a NFSe é necessário acessar o portal da NFSe, pois o mesmo não disponibiliza o serviço via webservice.");                    
                case Provedor.IPM_1_0:
                    new IPM_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.SYSTEMPRO_2_01:
                    new SystemPro_2_01.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.ISSONLINE_4R_2_0:
                    new IssOnline_4R_2_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.GEFISCO_1_0:
                    new GEFISCO_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssDSF_1_0:
                    new IssDSF_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Conam_2_0:
                    new Conam_2_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.NotaGoiania_2_0:
                    throw new NFSeCustomException("Para cancelar a NFSe é necessário acessar o portal da NFSe, pois o mesmo não disponibiliza o serviço via webservice.");
                case Provedor.TcheInfo_2_04:
                    new TcheInfo_2_04.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.WebISS_1_0:
                    new WebISS_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssCuritiba_1_0:
                    new IssCuritiba_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Coplan_2_02:
                    new Coplan_2_02.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // IssSJP_1_0, Megasoft_2_02 and WebISS_2_02 each throw the same portal message
                // here. IssSJP_1_0 and WebISS_2_02 still have handlers for transmitting and all
                // three queries.
                case Provedor.IssSJP_1_0:
                    throw new NFSeCustomException("Para cancelar a NFSe é necessário acessar o portal da NFSe, pois o mesmo não disponibiliza o serviço via webservice.");
                case Provedor.Megasoft_2_02:
                    throw new NFSeCustomException("Para cancelar a NFSe é necessário acessar o portal da NFSe, pois o mesmo não disponibiliza o serviço via webservice.");
                case Provedor.WebISS_2_02:
                    throw new NFSeCustomException("Para cancelar a NFSe é necessário acessar o portal da NFSe, pois o mesmo não disponibiliza o serviço via webservice.");
                case Provedor.SigCorp_2_04:
                    new SigCorp_2_04.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // IPM_1_0 cancels through its handler above, while IPM_2_4 throws the portal
                // message. The two IPM versions therefore differ in cancellation, though both
                // transmit and query status.
                case Provedor.IPM_2_4:
                    throw new NFSeCustomException("Para cancelar a NFSe é necessário acessar o portal da NFSe, pois o mesmo não disponibiliza o serviço via webservice.");
                case Provedor.EL_2_04:
                    new EL_2_04.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssNet_2_04:
                    new IssNet_2_04.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.IssWeb_2_01:
                    new IssWeb_2_01.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.DBSeller_2_04:
                    new DBSeller_2_04.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Agile_1_0:
                    new Agile_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Softplan_1_0:
                    new Softplan_1_0.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                case Provedor.Equiplano_1_00:
                    new Equiplano_1_00.CancelarNFSe(_servicoNFSe).Cancelar_NFSe(_nfse, _certificado, _pathArquivos);
                    break;
                // Four-argument style, reached only when the configuration flag checked above is
                // not set.
                case Provedor.IMA_2_03:
                    new IMA_2_03.CancelarNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Cancelar_NFSe();
                    break;
                case Provedor.Centi_2_0:
                    new Centi_2_0.CancelarNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Cancelar_NFSe();
                    break;
                case Provedor.Ginfes_1_0:
                    new Ginfes_1_0.CancelarNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Cancelar_NFSe();
                    break;                
                case Provedor.SigIss_1_03:
                    new SigIss_1_03.CancelarNFSe(_servicoNFSe, _nfse, _certificado, _pathArquivos).Cancelar_NFSe();
                    break;
                // Only a Provedor with no case at all reaches here. Its message says the cancel
                // service is not configured, unlike the portal message, which separates unlisted
                // providers from listed ones that can only cancel through the portal.
                default:
                    throw new NFSeCustomException("Serviço para cancelar NFSe não configurado");
            }
        }
        #endregion
    }
}
