/*
 * Picks the web service address for a CT-e request from the issuing state code and the environment
 * flag. Each non-contingency method first checks Ide_TipoEmissao. For 7 or 8 it hands off to a
 * matching contingency method, which switches on Tipo_Emissao_CTe instead of on the state.
 * Otherwise a switch on the state code picks a regional branch, and Ide_Ambiente equal to 1
 * selects the first address of the pair while any other value selects the second. Nothing is
 * stored between calls, and a code that no case matches leaves the switch with string.Empty, which
 * is then returned.
 */
using System;
using Jalritor.CT_e.Entidade;

namespace Jalritor.CT_e
{
    /// <summary>
    /// Declares no fields and only static methods, so every result depends only on the values read
    /// from the argument passed in, and the methods can be called in any order.
    /// </summary>
    public class WebServiceURL_4_00
    {
        /// <summary>
        /// Define as urls de autorização em contingência.
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLAutorizacaoContingencia(CTe cte)
        {
            // Stays string.Empty unless one of the two cases below matches, so an emission type
            // that maps to neither SVC_RS nor SVC_SP returns an empty address rather than
            // throwing.
            string stringURL = string.Empty;
            // The int is cast to the enum without any range check; C# accepts any int in an enum,
            // so an unlisted value simply matches no case.
            switch ((Tipo_Emissao_CTe)cte.Ide_TipoEmissao)
            {
                #region SVC-RS - Sefaz Virtual do Rio Grande do Sul
                case Tipo_Emissao_CTe.SVC_RS:
                    // Ide_Ambiente of exactly 1 takes the first address; 0, 2 or any other number
                    // takes the second, the homologacao host.
                    stringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeRecepcaoSincV4/CTeRecepcaoSincV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoSincV4/CTeRecepcaoSincV4.asmx";
                    break;
                #endregion

                #region SVC-SP - Sefaz Virtual do Estado de São Paulo
                // SVC_SP uses the same synchronous reception address that DefineURLAutorizacao
                // gives SP, RR, AP and PE, so a change to one should be checked against the other.
                case Tipo_Emissao_CTe.SVC_SP:
                    stringURL = (cte.Ide_Ambiente == 1)
                    ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoSincV4.asmx"
                    : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoSincV4.asmx";
                    break;
                    #endregion
            }
            // Returns the chosen address, or string.Empty when neither case matched.
            return stringURL;
        }

        /// <summary>
        /// Define as urls de autorização OS em contingência.
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLAutorizacaoContingenciaOS(CTe cte)
        {
            // Same shape as DefineURLAutorizacaoContingencia, but it points at the OS reception
            // service; DefineURLAutorizacaoOS delegates here for emission types 7 and 8.
            string stringURL = string.Empty;
            // Unlisted emission types fall through with string.Empty, exactly as in the other
            // contingency lookups.
            switch ((Tipo_Emissao_CTe)cte.Ide_TipoEmissao)
            {
                #region SVC-RS - Sefaz Virtual do Rio Grande do Sul
                case Tipo_Emissao_CTe.SVC_RS:
                    // Example: SVC_RS with Ide_Ambiente 1 gives the svrs CTeRecepcaoOSV4
                    // production address, and with Ide_Ambiente 2 the cte-homologacao one.
                    stringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeRecepcaoOSV4/CTeRecepcaoOSV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoOSV4/CTeRecepcaoOSV4.asmx";
                    break;
                #endregion

                #region SVC-SP - Sefaz Virtual do Estado de São Paulo
                // The SP pair here matches the SP and RR/AP/PE pair in DefineURLAutorizacaoOS, so
                // both places need editing together.
                case Tipo_Emissao_CTe.SVC_SP:
                    stringURL = (cte.Ide_Ambiente == 1)
                    ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoOSV4.asmx"
                    : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoOSV4.asmx";
                    break;
                    #endregion
            }
            return stringURL;
        }

        /// <summary>
        /// Define as urls de consulta em contingência.
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLConsultaContingencia(CTe cte)
        {
            // Filled only for the two contingency types; DefineURLConsulta calls this only after
            // checking for 7 or 8, so the state is never consulted on this path.
            string stringURL = string.Empty;
            // The switch reads Ide_TipoEmissao again instead of trusting the caller's 7/8 check,
            // so a 7 or 8 that maps to neither enum member still returns empty.
            switch ((Tipo_Emissao_CTe)cte.Ide_TipoEmissao)
            {
                #region SVC-RS - Sefaz Virtual do Rio Grande do Sul
                case Tipo_Emissao_CTe.SVC_RS:
                    stringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeConsultaV4/CTeConsultaV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeConsultaV4/CTeConsultaV4.asmx";
                    break;
                #endregion

                #region SVC-SP - Sefaz Virtual do Estado de São Paulo
                // Same consultation host as the normal SP branch in DefineURLConsulta.
                case Tipo_Emissao_CTe.SVC_SP:
                    stringURL = (cte.Ide_Ambiente == 1)
                        ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeConsultaV4.asmx"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeConsultaV4.asmx";
                    break;
                    #endregion
            }
            return stringURL;
        }

        /// <summary>
        /// Define as urls de evento em contingência.
        /// </summary>
        /// <param name="cteCC"></param>
        /// <returns></returns>
        public static string DefineURLEventoContingencia(CteCorrectionLetter cteCC)
        {
            // Takes CteCorrectionLetter because every DefineURLEvento overload funnels into the
            // CteCorrectionLetter version, and that version calls this one for emission types 7
            // and 8.
            string stringURL = string.Empty;
            // The environment and emission type come from the event object, so the copies made in
            // the wrapper overloads decide the result here.
            switch ((Tipo_Emissao_CTe)cteCC.Ide_TipoEmissao)
            {
                #region SVC-RS - Sefaz Virtual do Rio Grande do Sul
                case Tipo_Emissao_CTe.SVC_RS:
                    stringURL = (cteCC.Ide_Ambiente == 1)
                    ? "https://cte.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx"
                    : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx";
                    break;
                #endregion

                #region SVC-SP - Sefaz Virtual do Estado de São Paulo
                // The SP event reception address, shared with the SP and RR/AP/PE branches of
                // DefineURLEvento.
                case Tipo_Emissao_CTe.SVC_SP:
                    stringURL = (cteCC.Ide_Ambiente == 1)
                    ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoEventoV4.asmx"
                    : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoEventoV4.asmx";
                    break;
                    #endregion
            }
            return stringURL;
        }

        /// <summary>
        /// Define as urls de consulta de status do serviço em contingência.
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLConsultaStatusContingencia(CTe cte)
        {
            // The status-service counterpart of the other contingency lookups; it is reached only
            // from DefineURLConsultaStatus.
            string stringURL = string.Empty;
            // An unmatched emission type yields string.Empty, so a caller cannot tell an unknown
            // type from an unknown state by the result alone.
            switch ((Tipo_Emissao_CTe)cte.Ide_TipoEmissao)
            {
                #region SVC-RS - Sefaz Virtual do Rio Grande do Sul
                case Tipo_Emissao_CTe.SVC_RS:
                    stringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeStatusServicoV4/CTeStatusServicoV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeStatusServicoV4/CTeStatusServicoV4.asmx";
                    break;
                #endregion

                #region SVC-SP - Sefaz Virtual do Estado de São Paulo
                case Tipo_Emissao_CTe.SVC_SP:
                    stringURL = (cte.Ide_Ambiente == 1)
                        ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeStatusServicoV4.asmx"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeStatusServicoV4.asmx";
                    break;
                    #endregion
            }
            return stringURL;
        }

        /// <summary>
        /// Monta a url de Autorização dependendo do tipo de emissão (TpNF).
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLAutorizacao(CTe cte)
        {
            // Holds the state branch's result. Before any state lookup, an Ide_TipoEmissao of 7 or
            // 8 returns the contingency address, so the emitter's state is ignored on that path.
            // For example, an MG document with type 7 never reaches the MG case.
            string StringURL = string.Empty;

            //Verifica se é uma emissão contingência
            if (cte.Ide_TipoEmissao == 7 || cte.Ide_TipoEmissao == 8)
                return DefineURLAutorizacaoContingencia(cte);

            // Example: a document whose Ide_CodUFEmitente maps to RS, with Ide_Ambiente 1, lands
            // in the shared group below and gets the svrs production CTeRecepcaoSincV4 address.
            switch ((Tipo_Cod_Estados_IBGE)cte.Ide_CodUFEmitente)
            {

                #region  MS - Mato Grosso do Sul
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MS:
                    // The MS addresses have no .asmx suffix, unlike the SP and svrs ones, so the
                    // exact strings matter when editing.
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://producao.cte.ms.gov.br/ws/CTeRecepcaoSincV4"
                        : "https://homologacao.cte.ms.gov.br/ws/CTeRecepcaoSincV4";
                    break;
                #endregion

                #region MT - Mato Grosso
                // MT's synchronous reception lives under the ctews2/services path on both hosts.
                case Tipo_Cod_Estados_IBGE.MT:
//HOMOLOGACAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.sefaz.mt.gov.br/ctews2/services/CTeRecepcaoSincV4"
                        : "https://homologacao.sefaz.mt.gov.br/ctews2/services/CTeRecepcaoSincV4";
                    break;
                #endregion

                #region MG - Minas Gerais
//HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MG:
                    // MG uses cte.fazenda for the first branch and the hcte host for the second.
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.fazenda.mg.gov.br/cte/services/CTeRecepcaoSincV4"
                        : "https://hcte.fazenda.mg.gov.br/cte/services/CTeRecepcaoSincV4";
                    break;
                #endregion

                #region PR - Paraná
                // PR's addresses sit under the cte4 path segment.
                case Tipo_Cod_Estados_IBGE.PR:
//HOMOLOGACAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.fazenda.pr.gov.br/cte4/CTeRecepcaoSincV4"
                        : "https://homologacao.cte.fazenda.pr.gov.br/cte4/CTeRecepcaoSincV4";
                    break;
                #endregion

                #region SP - São Paulo
                // SP uses the CTeWS/WS path on the nfe.fazenda hosts.
                case Tipo_Cod_Estados_IBGE.SP:
//HOMOLOGACAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoSincV4.asmx"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoSincV4.asmx";
                    break;
                #endregion
                #region RR - AP - PE
                // RR, AP and PE return exactly SP's pair, so changing SP's address means changing
                // this group as well.
                case Tipo_Cod_Estados_IBGE.RR:
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.PE:
//HOMOLOGACAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoSincV4.asmx"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoSincV4.asmx";
                    break;
                #endregion

                #region RO - AC - AM - PA - TO - MA - PI - CE - RN - PB - AL - SE - BA - ES - RJ - SC - RS - GO - DF
                // These nineteen codes share one pair of svrs addresses; a state moved out of this
                // list must get its own case, or it will return string.Empty.
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.AM:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.MA:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.CE:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.BA:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.RS:
                case Tipo_Cod_Estados_IBGE.GO:
                case Tipo_Cod_Estados_IBGE.DF:
//HOMOLOGACAO OK
//PRODUCAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeRecepcaoSincV4/CTeRecepcaoSincV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoSincV4/CTeRecepcaoSincV4.asmx";
                    break;
                    #endregion
            }
            // Returns string.Empty for any state code not listed above.
            return StringURL;
        }

        /// <summary>
        /// Monta a url de Autorização dependendo do tipo de emissão (TpNF).
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLAutorizacaoOS(CTe cte)
        {
            // The OS variant follows the same order: the contingency check for 7 or 8 comes first,
            // then the state switch over the OS reception paths.
            string StringURL = string.Empty;

            //Verifica se é uma emissão em contingência
            if (cte.Ide_TipoEmissao == 7 || cte.Ide_TipoEmissao == 8)
                return DefineURLAutorizacaoContingenciaOS(cte);

            // The cases mirror DefineURLAutorizacao's groups, with the OS service name in every
            // address.
            switch ((Tipo_Cod_Estados_IBGE)cte.Ide_CodUFEmitente)
            {

                #region  MS - Mato Grosso do Sul
                case Tipo_Cod_Estados_IBGE.MS:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://producao.cte.ms.gov.br/ws/CTeRecepcaoOSV4"
                        : "";
                    break;
                #endregion

                #region MT - Mato Grosso
                case Tipo_Cod_Estados_IBGE.MT:
                    // MT's OS reception sits under the ctews/services path segment.
                    StringURL = (cte.Ide_Ambiente == 1)
                    ? "https://cte.sefaz.mt.gov.br/ctews/services/CTeRecepcaoOSV4"
                    : "https://homologacao.sefaz.mt.gov.br/ctews/services/CTeRecepcaoOSV4";
                    break;
                #endregion

                #region MG - Minas Gerais
                case Tipo_Cod_Estados_IBGE.MG:
                    // MG keeps the same two hosts as its other services, changing only the service
                    // name.
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.fazenda.mg.gov.br/cte/services/CTeRecepcaoOSV4"
                        : "https://hcte.fazenda.mg.gov.br/cte/services/CTeRecepcaoOSV4";
                    break;
                #endregion

                #region PR - Paraná
                case Tipo_Cod_Estados_IBGE.PR:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.fazenda.pr.gov.br/cte4/CTeRecepcaoOSV4"
                        : "https://homologacao.cte.fazenda.pr.gov.br/cte4/CTeRecepcaoOSV4";
                    break;
                #endregion

                #region SP - São Paulo
                case Tipo_Cod_Estados_IBGE.SP:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoOSV4.asmx"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoOSV4.asmx";
                    break;
                #endregion
                #region RR - AP - PE
                // RR, AP and PE share SP's OS pair here too.
                case Tipo_Cod_Estados_IBGE.RR:
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.PE:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoOSV4.asmx"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoOSV4.asmx";
                    break;
                #endregion

                #region RO - AC - AM - PA - TO - MA - PI - CE - RN - PB - AL - SE - BA - ES - RJ - SC - RS - GO - DF
                // The same nineteen-code group as in the other state lookups, sent to the svrs
                // CTeRecepcaoOSV4 pair.
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.AM:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.MA:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.CE:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.BA:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.RS:
                case Tipo_Cod_Estados_IBGE.GO:
                case Tipo_Cod_Estados_IBGE.DF:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeRecepcaoOSV4/CTeRecepcaoOSV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoOSV4/CTeRecepcaoOSV4.asmx";
                    break;
                    #endregion
            }
            // An unknown state code yields string.Empty.
            return StringURL;
        }

        /// <summary>
        /// Monta a url de ConsultaStatus dependendo do tipo de emissão (TpNF).
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLConsultaStatus(CTe cte)
        {
            // Status queries take the same route as authorization. Types 7 and 8 go to
            // DefineURLConsultaStatusContingencia, and everything else goes through the state
            // switch.
            string StringURL = string.Empty;

            //Verifica se é uma emissão contingência
            if (cte.Ide_TipoEmissao == 7 || cte.Ide_TipoEmissao == 8)
                return DefineURLConsultaStatusContingencia(cte);

            // Example: an MT document with Ide_Ambiente 2 gets the homologacao.sefaz.mt.gov.br
            // ctews2 status address.
            switch ((Tipo_Cod_Estados_IBGE)cte.Ide_CodUFEmitente)
            {

                #region  MS - Mato Grosso do Sul
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MS:
                    // MS status addresses follow the same pattern as its reception service, again
                    // without a suffix.
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://producao.cte.ms.gov.br/ws/CTeStatusServicoV4"
                        : "https://homologacao.cte.ms.gov.br/ws/CTeStatusServicoV4";
                    break;
                #endregion

                #region MT - Mato Grosso
                case Tipo_Cod_Estados_IBGE.MT:
//HOMOLOGACAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.sefaz.mt.gov.br/ctews2/services/CTeStatusServicoV4"
                        : "https://homologacao.sefaz.mt.gov.br/ctews2/services/CTeStatusServicoV4";
                    break;
                #endregion

                #region MG - Minas Gerais
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MG:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.fazenda.mg.gov.br/cte/services/CTeStatusServicoV4"
                        : "https://hcte.fazenda.mg.gov.br/cte/services/CTeStatusServicoV4";
                    break;
                #endregion

                #region PR - Paraná
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.PR:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.fazenda.pr.gov.br/cte4/CTeStatusServicoV4"
                        : "https://homologacao.cte.fazenda.pr.gov.br/cte4/CTeStatusServicoV4";
                    break;
                #endregion

                #region SP - São Paulo
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.SP:
                    StringURL = (cte.Ide_Ambiente == 1)
                     ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeStatusServicoV4.asmx"
                     : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeStatusServicoV4.asmx";
                    break;
                #endregion
                #region RR - AP - PE
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.RR:
                // AP and PE fall through with RR into SP's status pair.
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.PE:
                    StringURL = (cte.Ide_Ambiente == 1)
                     ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeStatusServicoV4.asmx"
                     : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeStatusServicoV4.asmx";
                    break;
                #endregion

                #region RO - AC - AM - PA - TO - MA - PI - CE - RN - PB - AL - SE - BA - ES - RJ - SC - RS - GO - DF
                // Shared svrs group for status; the membership must match the other methods, or
                // states will be routed differently per service.
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.AM:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.MA:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.CE:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.BA:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.RS:
                case Tipo_Cod_Estados_IBGE.GO:
                case Tipo_Cod_Estados_IBGE.DF:
//HOMOLOGACAO OK
//PRODUCAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeStatusServicoV4/CTeStatusServicoV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeStatusServicoV4/CTeStatusServicoV4.asmx";
                    break;
                    #endregion
            }
            // Returns the chosen status address, or string.Empty for an unlisted state.
            return StringURL;
        }

        /// <summary>
        /// Monta a url de Evento dependendo do tipo de emissão (TpNF) e id do UF (cUF).
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLEvento(CTe cte)
        {
            // Builds a temporary CteCorrectionLetter carrying the document's state, environment
            // and emission type. Event address selection therefore lives in a single overload, and
            // the contingency check still sees the document's real emission type.
            CteCorrectionLetter evento = new CteCorrectionLetter();
            evento.Ide_CodUFEmitente = cte.Ide_CodUFEmitente;
            evento.Ide_Ambiente = cte.Ide_Ambiente;
            evento.Ide_TipoEmissao = cte.Ide_TipoEmissao;
            // Delegates to the CteCorrectionLetter overload, so a new event address only needs
            // adding there.
            return DefineURLEvento(evento);
        }

        /// <summary>
        /// Monta a url de Evento dependendo do tipo de emissão (TpNF) e id do UF (cUF).
        /// </summary>
        /// <param name="cteDesacordo"></param>
        /// <returns></returns>
        public static string DefineURLEvento(CTeManifestarDesacordo cteDesacordo)
        {
            // Only the state code and environment are copied, not Ide_TipoEmissao. The contingency
            // check in the shared overload therefore sees whatever emission type a new
            // CteCorrectionLetter starts with.
            CteCorrectionLetter evento = new CteCorrectionLetter();
            evento.Ide_CodUFEmitente = cteDesacordo.Ide_CodUFEmitente;
            evento.Ide_Ambiente = cteDesacordo.Ide_Ambiente;
            // Same delegation as the CTe overload above.
            return DefineURLEvento(evento);
        }

        /// <summary>
        /// Monta a url de Evento dependendo do tipo de emissão (TpNF) e id do UF (cUF).
        /// </summary>
        /// <param name="cteCC"></param>
        /// <returns></returns>
        public static string DefineURLEvento(CteCorrectionLetter cteCC)
        {
            // The single place where event addresses are chosen; both wrapper overloads end up
            // here.
            string StringURL = string.Empty;

            //Verifica se é uma emissão contingência
            if (cteCC.Ide_TipoEmissao == 7 || cteCC.Ide_TipoEmissao == 8)
                return DefineURLEventoContingencia(cteCC);

            // MT is listed before MS here, unlike elsewhere; case order has no effect because
            // every label is a distinct constant.
            switch ((Tipo_Cod_Estados_IBGE)cteCC.Ide_CodUFEmitente)
            {

                #region MT - Mato Grosso
                
                case Tipo_Cod_Estados_IBGE.MT:
//HOMOLOGACAO OK
                    StringURL = (cteCC.Ide_Ambiente == 1)
                        ? "https://cte.sefaz.mt.gov.br/ctews2/services/CTeRecepcaoEventoV4"
                        : "https://homologacao.sefaz.mt.gov.br/ctews2/services/CTeRecepcaoEventoV4";
                    break;
                #endregion

                #region  MS - Mato Grosso do Sul
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MS:
                    // MS event reception uses the producao and homologacao subdomains, as its
                    // other services do.
                    StringURL = (cteCC.Ide_Ambiente == 1)
                        ? "https://producao.cte.ms.gov.br/ws/CTeRecepcaoEventoV4"
                        : "https://homologacao.cte.ms.gov.br/ws/CTeRecepcaoEventoV4";
                    break;
                #endregion

                #region MG - Minas Gerais
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MG:
                    StringURL = (cteCC.Ide_Ambiente == 1)
                         ? "https://cte.fazenda.mg.gov.br/cte/services/CTeRecepcaoEventoV4"
                         : "https://hcte.fazenda.mg.gov.br/cte/services/CTeRecepcaoEventoV4";
                    break;
                #endregion

                #region PR - Paraná
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.PR:
                    // The PR event address is under cte4, like PR's other services.
                    StringURL = (cteCC.Ide_Ambiente == 1)
                          ? "https://cte.fazenda.pr.gov.br/cte4/CTeRecepcaoEventoV4"
                          : "https://homologacao.cte.fazenda.pr.gov.br/cte4/CTeRecepcaoEventoV4";
                    break;
                    #endregion

                #region SP - São Paulo
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.SP:
                    StringURL = (cteCC.Ide_Ambiente == 1)
                         ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoEventoV4.asmx"
                         : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoEventoV4.asmx";
                    break;
                #endregion
                #region RR - AP - PE
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.RR:
                // AP and PE fall through with RR to SP's event reception pair.
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.PE:
                    StringURL = (cteCC.Ide_Ambiente == 1)
                         ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoEventoV4.asmx"
                         : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeRecepcaoEventoV4.asmx";
                    break;
                #endregion

                #region RO - AC - AM - PA - TO - MA - PI - CE - RN - PB - AL - SE - BA - ES - RJ - SC - RS - GO - DF
                // The nineteen-code svrs group for events, the same list as for authorization and
                // status.
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.AM:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.MA:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.CE:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.BA:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.RS:
                case Tipo_Cod_Estados_IBGE.GO:
                case Tipo_Cod_Estados_IBGE.DF:
//HOMOLOGACAO OK
//PRODUCAO OK
                    StringURL = (cteCC.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx";
                    break;
                    #endregion
            }
            // Returns string.Empty when the state code matched nothing.
            return StringURL;
        }

        /// <summary>
        /// Monta a url de Consulta dependendo do tipo de emissão (TpNF) e id do UF (cUF).
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        public static string DefineURLConsulta(CTe cte)
        {
            // Consultation follows the shared pattern: types 7 and 8 go to
            // DefineURLConsultaContingencia first, then the state switch runs.
            string StringURL = string.Empty;

            //Verifica se é uma emissão contingência
            if (cte.Ide_TipoEmissao == 7 || cte.Ide_TipoEmissao == 8)
                return DefineURLConsultaContingencia(cte);

            // Example: a PR document with Ide_Ambiente 1 returns the cte.fazenda.pr.gov.br cte4
            // CTeConsultaV4 address.
            switch ((Tipo_Cod_Estados_IBGE)cte.Ide_CodUFEmitente)
            {

                #region  MS - Mato Grosso do Sul
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MS: //MS_Consulta
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://producao.cte.ms.gov.br/ws/CTeConsultaV4"
                        : "https://homologacao.cte.ms.gov.br/ws/CTeConsultaV4";
                    break;
                #endregion

                #region MT - Mato Grosso
                case Tipo_Cod_Estados_IBGE.MT:
//HOMOLOGACAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.sefaz.mt.gov.br/ctews2/services/CTeConsultaV4"
                        : "https://homologacao.sefaz.mt.gov.br/ctews2/services/CTeConsultaV4";
                    break;
                #endregion

                #region MG - Minas Gerais
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.MG:
                    StringURL = (cte.Ide_Ambiente == 1)
                       ? "https://cte.fazenda.mg.gov.br/cte/services/CTeConsultaV4"
                       : "https://hcte.fazenda.mg.gov.br/cte/services/CTeConsultaV4";
                    break;
                #endregion

                #region PR - Paraná
//HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.PR:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.fazenda.pr.gov.br/cte4/CTeConsultaV4"
                        : "https://homologacao.cte.fazenda.pr.gov.br/cte4/CTeConsultaV4";
                    break;
                #endregion

                #region SP - São Paulo
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.SP:
                    StringURL = (cte.Ide_Ambiente == 1)
                      ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeConsultaV4.asmx"
                      : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeConsultaV4.asmx";
                    break;
                #endregion
                #region RR - AP - PE
                //HOMOLOGACAO OK
                case Tipo_Cod_Estados_IBGE.RR:
                // AP and PE share RR's branch and therefore SP's consultation pair.
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.PE:
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://nfe.fazenda.sp.gov.br/CTeWS/WS/CTeConsultaV4.asmx"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeWS/WS/CTeConsultaV4.asmx";
                    break;
                #endregion

                #region RO - AC - AM - PA - TO - MA - PI - CE - RN - PB - AL - SE - BA - ES - RJ - SC - RS - GO - DF
                // The same nineteen-code group, pointed at the svrs CTeConsultaV4 pair.
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.AM:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.MA:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.CE:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.BA:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.RS:
                case Tipo_Cod_Estados_IBGE.GO:
                case Tipo_Cod_Estados_IBGE.DF:
//HOMOLOGACAO OK
//PRODUCAO OK
                    StringURL = (cte.Ide_Ambiente == 1)
                        ? "https://cte.svrs.rs.gov.br/ws/CTeConsultaV4/CTeConsultaV4.asmx"
                        : "https://cte-homologacao.svrs.rs.gov.br/ws/CTeConsultaV4/CTeConsultaV4.asmx";
                    break;
                    #endregion
            }
            // An unlisted state code returns string.Empty.
            return StringURL;
        }

        /// <summary>
        /// Monta a url de Inutilização dependendo do id do UF (cUF).
        /// </summary>
        /// <param name="cte"></param>
        /// <returns></returns>
        [Obsolete("versão 4.0 não faz inutilização")]
        public static string DefineURLInutilizacao(InutilizacaoNumeracaoCTe cte)
        {

            // Reads CodUf and Ambiente, which are named differently from the Ide_-prefixed fields
            // on CTe.
            string stringURL = string.Empty;
            // RS has its own case here and is left out of the shared group below; C# rejects a
            // duplicate case label, so RS can appear only once.
            switch ((Tipo_Cod_Estados_IBGE)cte.CodUf)
            {
                #region RS - Rio Grande do Sul
                case Tipo_Cod_Estados_IBGE.RS:
                    stringURL = cte.Ambiente == 1 ? "" : "";
                    break;
                #endregion

                #region MS - Mato Grosso do Sul
                case Tipo_Cod_Estados_IBGE.MS:
                    stringURL = cte.Ambiente == 1 ? "" : "";
                    break;
                #endregion

                #region MT - Mato Grosso
                case Tipo_Cod_Estados_IBGE.MT:
                    stringURL = cte.Ambiente == 1 ? "" : "";
                    break;
                #endregion

                #region MG - Minas Gerais
                case Tipo_Cod_Estados_IBGE.MG:
                    stringURL = cte.Ambiente == 1 ? "" : "";
                    break;
                #endregion

                #region PR - Paraná
                case Tipo_Cod_Estados_IBGE.PR:
                    stringURL = cte.Ambiente == 1 ? "" : "";
                    break;
                #endregion

                #region SP - São Paulo
                case Tipo_Cod_Estados_IBGE.SP:
                    stringURL = cte.Ambiente == 1 ? "" : "";
                    break;
                #endregion
                #region RR - AP - PE
                case Tipo_Cod_Estados_IBGE.RR:
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.PE:
                        stringURL = cte.Ambiente == 1 ? "" : "";
                        break;
                #endregion

                #region RO - AC - AM - PA - TO - MA - PI - CE - RN - PB - AL - SE - BA - ES - RJ - SC - GO - DF
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.AM:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.MA:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.CE:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.BA:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.GO:
                case Tipo_Cod_Estados_IBGE.DF:
                    stringURL = cte.Ambiente == 1 ? "" : "";
                    break;
                    #endregion
            }
            return stringURL;
        }

        /// <summary>
        /// Monta a url de download CT-e (Para manifestação DF-e).
        /// </summary>
        /// <param name="docFisc"></param>
        /// <returns></returns>
        public static string DefineURLDownloadDFe(DownloadDocFiscais docFisc)
        {
            // Download addresses do not depend on state: one national pair is chosen only by
            // Ambiente, with 1 giving the www1 host and any other value the hom1 host.
            if (docFisc.Ambiente == 1)
                return "https://www1.cte.fazenda.gov.br/CTeDistribuicaoDFe/CTeDistribuicaoDFe.asmx";
            else
                return "https://hom1.cte.fazenda.gov.br/CTeDistribuicaoDFe/CTeDistribuicaoDFe.asmx";
        }

        /// <summary>
        /// Monta a url de QRCode.
        /// </summary>
        /// <returns></returns>
        public static string URLQRCode(CTe cte)
        {
            // Filled by the state switch below; an unlisted code returns string.Empty.
            string stringURL = string.Empty;
            // Switches on Emit_CodUF rather than the Ide_CodUFEmitente read by every other method
            // here. A document whose two codes differ can get a QR address for a different state
            // than its service addresses.
            switch ((Tipo_Cod_Estados_IBGE)cte.Emit_CodUF)
            {
                #region MS - Mato Grosso do Sul
                case Tipo_Cod_Estados_IBGE.MS:
                    //NT2015_002 – MS – NT_015 (http://www.dfe.ms.gov.br/nfe/qrcode) 
                    stringURL = cte.Ide_Ambiente == 1
                        ? "http://www.dfe.ms.gov.br/cte/qrcode"
                        : "http://www.dfe.ms.gov.br/cte/qrcode";
                    break;
                #endregion

                #region MG - Minas Gerais
                case Tipo_Cod_Estados_IBGE.MG:
                    // MG also returns one address for both environments.
                    stringURL = cte.Ide_Ambiente == 1
                        ? "https://portalcte.fazenda.mg.gov.br/portalcte/sistema/qrcode.xhtml"
                        : "https://portalcte.fazenda.mg.gov.br/portalcte/sistema/qrcode.xhtml";
                    break;
                #endregion

                #region MT - Mato Grosso
                case Tipo_Cod_Estados_IBGE.MT:
                    // MT is among the few QR cases where the environment selects a separate
                    // homologacao host.
                    stringURL = cte.Ide_Ambiente == 1
                    //NT2015_002 – MT – NT_013 (http://www.sefaz.mt.gov.br /cte/qrcode) e NT_015(http://www.sefaz.mt.gov.br /cte/qrCode)
                    //NT2016_001 - > Adotar o portal - https://www.sefaz.mt.gov.br/cte/qrcode
                        ? "https://www.sefaz.mt.gov.br/cte/qrcode"
                        : "https://homologacao.sefaz.mt.gov.br/cte/qrcode";
                    break;
                #endregion

                #region PR - Paraná
                case Tipo_Cod_Estados_IBGE.PR:
                    //NT2015_002 – NT2014_002 (http://www.fazenda.pr.gov.br /nfce/qrcode) / NT_015 (http://www.fazenda.pr.gov.br /nfce/qrCode)
                    stringURL = cte.Ide_Ambiente == 1
                        ? "http://www.fazenda.pr.gov.br/cte/qrcode"
                        : "http://www.fazenda.pr.gov.br/cte/qrcode";
                    break;
                    #endregion

                #region RO - AC - AM - PA - TO - MA - PI - CE - RN - PB - AL - SE - BA - ES - RJ - SC - RS - GO - DF
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.AM:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.MA:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.CE:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.BA:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.RS:
                case Tipo_Cod_Estados_IBGE.GO:
                case Tipo_Cod_Estados_IBGE.DF:
                    // The nineteen-code group gets the same svrs portal address whatever
                    // Ide_Ambiente holds.
                    stringURL = cte.Ide_Ambiente == 1
                    //NT2017_002 - > Adotar o portal - https://dfe-portal.svrs.rs.gov.br/cte/qrCode
                        ? "https://dfe-portal.svrs.rs.gov.br/cte/qrCode"
                        : "https://dfe-portal.svrs.rs.gov.br/cte/qrCode";
                    break;
                #endregion

                #region RR - AP - PE - SP
                // SP joins RR, AP and PE in one QR group here instead of having its own case; each
                // of the four gets the nfe.fazenda CTeConsulta qrCode pair.
                case Tipo_Cod_Estados_IBGE.RR: //RR_QRCode
                case Tipo_Cod_Estados_IBGE.AP: //AP_QRCode
                case Tipo_Cod_Estados_IBGE.PE: //PE_QRCode
                case Tipo_Cod_Estados_IBGE.SP: //SP_QRCode
                    stringURL = cte.Ide_Ambiente == 1
                        ? "https://nfe.fazenda.sp.gov.br/CTeConsulta/qrCode"
                        : "https://homologacao.nfe.fazenda.sp.gov.br/CTeConsulta/qrCode";
                    break;
                    #endregion
            }
            // Returns the QR address, or string.Empty when Emit_CodUF matched no case.
            return stringURL;
        }
    }
}
