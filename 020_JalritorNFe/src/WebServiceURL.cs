/*
 * Maps a fiscal document request to the full web service address it must be posted to; nothing
 * here opens a connection. Each public method serves one operation and picks among hard-coded
 * address pairs using four inputs: the issuer's state code, the environment value (1 takes the
 * first address of each pair, anything else the second), the document model, and the
 * TransmitirNFe4_00 switch between legacy and version 4 paths. Authorization, its return, the
 * protocol query, events and the status query first hand emission types 6 and 7 to a contingency
 * method keyed by emission type. Apart from the event lookup, which falls back to the national
 * portal, an unmatched input yields the empty string.
 */
using System;
using Jalritor.NF_e.Entidade;
using Jalritor.Util;

namespace Jalritor.NF_e
{
    /// <summary>
    /// The class keeps no state between calls. Its only shared value is dataAlteracaoWSCeara, which
    /// a static initializer sets through ConversorHelper.Date when the class is first used. After
    /// that it is only read, by every CE branch except the taxpayer lookup, to choose between the
    /// SVRS hosts and the state's own host. Each method builds its answer in a local variable.
    /// Calls therefore affect one another only through the null-model default that several methods
    /// write back into the argument object.
    /// </summary>
    public class WebServiceURL
    {

        // Data a partir da qual o CE passa a usar os WS da Sefaz Virtual RS
        private static DateTime dataAlteracaoWSCeara = ConversorHelper.Date("10/01/2022 09:00");

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Autorizar a Nota Fiscal Eletrônica em Contingência
        /// </summary>
        /// <returns>URL Completa do Serviço para Autorizar a Nota Fiscal Eletrônica em Contingência</returns>
        public static string DefineURLAutorizacaoContingencia(NFe nfe)
        {
            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            //Escolhe a URL do servidor
            switch ((Tipo_Emissao_NFE)nfe.Ide_TipoEmissao)
            {
                // Chooses by emission type alone and ignores state, model and the version switch,
                // so every address it can return is a version 4 path. DefineURLAutorizacao reaches
                // it for model 55 with emission type 6 or 7, but any caller may use it directly.
                // The emission type is cast to Tipo_Emissao_NFE and only its SVC_RS and SVC_AN
                // members have a case.
                case Tipo_Emissao_NFE.SVC_RS:
                    // Worked case: emission type SVC_RS with Ide_Ambiente 1 returns the nfe.svrs
                    // production address. With Ide_Ambiente 2, 0 or any other value, the same
                    // expression returns the nfe-homologacao.svrs address, because only the exact
                    // value 1 counts as production. Every address pair in this class follows this
                    // rule.
                    URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                    break;
                // SVC_AN maps to the national svc.fazenda host pair. Production uses the www
                // prefix and homologation the hom prefix, and both share the same NFeAutorizacao4
                // path.
                case Tipo_Emissao_NFE.SVC_AN:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://www.svc.fazenda.gov.br/NFeAutorizacao4/NFeAutorizacao4.asmx" : "https://hom.svc.fazenda.gov.br/NFeAutorizacao4/NFeAutorizacao4.asmx");// fim ambiente produção
                    break;
            }//fim switch case

            // Stays empty when the emission type is neither SVC_RS nor SVC_AN, which is the case
            // the initial empty assignment marks. A direct call with a normal emission type
            // therefore gets an empty string, not the state's regular address.
            return URL;
        }// fim método DefineURLAutorizacaoContingencia

        /// <summary>
        /// Método para pegar a URL completa do Serviço para retorno de Autorizar a Nota Fiscal Eletrônica em Contingência
        /// </summary>
        /// <returns>URL Completa do Serviço para retorno de Autorizar a Nota Fiscal Eletrônica em Contingência</returns>
        public static string DefineURLAutorizacaoRetornoContingencia(NFe nfe)
        {
            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            //Escolhe a URL do servidor
            switch ((Tipo_Emissao_NFE)nfe.Ide_TipoEmissao)
            {
                // Uses the same emission-type dispatch as DefineURLAutorizacaoContingencia and
                // returns the companion receipt endpoint. For each type both methods resolve to
                // the same host and differ only in the NfeRetAutorizacao path segment.
                case Tipo_Emissao_NFE.SVC_RS:
                    // SVRS pair: Ide_Ambiente 1 gives the nfe.svrs production host and any other
                    // value the nfe-homologacao.svrs host. The NFeRetAutorizacao4 path is the same
                    // in both.
                    URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                    break;
                // SVC_AN branch. Like SVC_RS it never reads TransmitirNFe4_00, so a caller still
                // configured for legacy paths gets a version 4 address while in contingency.
                case Tipo_Emissao_NFE.SVC_AN:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://www.svc.fazenda.gov.br/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx" : "https://hom.svc.fazenda.gov.br/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx");// fim ambiente produção
                    break;
            }//fim switch case

            // Empty for any other emission type. DefineURLAutorizacaoRetorno only calls this
            // method after confirming model 55 and emission type 6 or 7.
            return URL;
        }// fim método DefineURLAutorizacaoRetornoContingencia

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Consultar a Nota Fiscal Eletrônica em Contingência
        /// </summary>
        /// <returns>URL Completa do Serviço para Consultar a Nota Fiscal Eletrônica em Contingência</returns>
        public static string DefineURLConsultaContingencia(NFe nfe)
        {
            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            //Escolhe a URL do servidor
            switch ((Tipo_Emissao_NFE)nfe.Ide_TipoEmissao)
            {
                // Protocol query in contingency, chosen by emission type only. The two hosts name
                // the same operation differently: NfeConsulta4 on SVRS and NFeConsultaProtocolo4
                // on the national SVC host. An edit to one branch therefore cannot simply copy the
                // other's path.
                case Tipo_Emissao_NFE.SVC_RS:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                    break;
                case Tipo_Emissao_NFE.SVC_AN:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://www.svc.fazenda.gov.br/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx" : "https://hom.svc.fazenda.gov.br/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx");// fim ambiente produção
                    break;
            }//fim switch case

            // Empty when the emission type matches neither contingency mode. This is the value
            // DefineURLConsulta returns for model 55 with type 6 or 7 if neither case matched.
            return URL;
        }// fim método DefineURLConsultaContingencia

        /// <summary>
        /// Método para pegar a URL completa do Serviço de Recepção de Eventos em Contingência
        /// </summary>
        /// <returns>URL completa do Serviço de Recepção de Eventos</returns>
        public static string DefineURLEventoContingencia(NFe nfe)
        {
            // Starts empty, so an emission type other than SVC_RS or SVC_AN returns an empty
            // string. Unlike DefineURLEvento, this method has no national-portal default.
            string URL = string.Empty;
            //Confere estado que está sendo emitido a nota fiscal
            switch ((Tipo_Emissao_NFE)nfe.Ide_TipoEmissao)
            {
                // SVRS event reception with the version 4 path only. Model, state and
                // TransmitirNFe4_00 are not read.
                case Tipo_Emissao_NFE.SVC_RS:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx");
                    break;
                // National SVC event host, selected when the emission type is SVC_AN. Environment
                // 1 picks the www host, anything else the hom host.
                case Tipo_Emissao_NFE.SVC_AN:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://www.svc.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx" : "https://hom.svc.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx");
                    break;
            }//fim switch case
            // DefineURLEvento returns this value unchanged for model 55 with emission type 6 or 7.
            // Those calls bypass its state switch and its default branch.
            return URL;
        }//fim método DefineURLEventoContingencia

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Consultar o Status do Serviço em Contingência
        /// </summary>
        /// <returns>URL Completa do Serviço para Consultar o Status do Serviço em Contingência</returns>
        public static string DefineURLConsultaStatusContingencia(NFe nfe)
        {
            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            //Escolhe a URL do servidor
            switch ((Tipo_Emissao_NFE)nfe.Ide_TipoEmissao)
            {
                // Status query in contingency, chosen by emission type. DefineURLConsultaStatus
                // diverts here for type 6 or 7 without checking the model, so NFC-e status checks
                // in those modes also arrive here.
                case Tipo_Emissao_NFE.SVC_RS:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx");// fim ambiente produção
                    break;
                // SVC_AN branch. As in every contingency method, only version 4 paths are offered
                // and the version switch is ignored.
                case Tipo_Emissao_NFE.SVC_AN:
                    URL = (nfe.Ide_Ambiente == 1 ? "https://www.svc.fazenda.gov.br/NFeStatusServico4/NFeStatusServico4.asmx" : "https://hom.svc.fazenda.gov.br/NFeStatusServico4/NFeStatusServico4.asmx");// fim ambiente produção
                    break;
            }//fim switch case

            // Empty when the emission type is neither contingency mode.
            return URL;
        }// fim método DefineURLConsultaStatusContingencia

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Autorizar a Nota Fiscal Eletrônica
        /// </summary>
        /// <returns>URL Completa do Serviço para Autorizar a Nota Fiscal Eletrônica</returns>
        public static string DefineURLAutorizacao(NFe nfe)
        {
            // Se Ide_ModeloDocumento for nulo assume que é modelo 55
            if (nfe.Ide_ModeloDocumento == null) nfe.Ide_ModeloDocumento = "55";

            //Atribui a string vazia para verificar no final se a URL foi prrenchida corretamente
            string URL = string.Empty;
            // Runs after a null model has been replaced with "55" on the caller's own object, so
            // that change persists after return. The diversion needs both conditions: the model
            // must be exactly "55" and the emission type 6 or 7. A model "65" document with
            // emission type 6 skips it and is resolved by state below.
            if (nfe.Ide_ModeloDocumento == "55" && (nfe.Ide_TipoEmissao == 6 || nfe.Ide_TipoEmissao == 7))
            {// Se estiver em modo de Contingência Svc-AN ou Svc-Rs use o método da contingência
                // Returns at once. On this path the state code, the version switch and the CE date
                // test are never read.
                return DefineURLAutorizacaoContingencia(nfe);
            }
            else
            {//Senão o prosigue com a determinação normal
                //Escolhe a URL do servidor
                switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente)
                {
                    // The numeric state code is cast to Tipo_Cod_Estados_IBGE. A value that
                    // matches no case leaves URL empty, since this switch has no default branch.
                    // RS uses its own sefazrs hosts: nfe for model 55, nfce for any other model.
                    case Tipo_Cod_Estados_IBGE.RS:
                        // Exact, case-sensitive comparison. "65", an empty string, or "55" with a
                        // leading space all take the NFC-e branch. Null cannot reach this line
                        // because of the default set at the top.
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            // TransmitirNFe4_00 false keeps the legacy NFeAutorizacao.asmx path;
                            // true adds the 4 suffix. Example: RS, model 55, switch true,
                            // Ide_Ambiente 1 gives the nfe.sefazrs production address ending in
                            // NFeAutorizacao4.asmx. The same inputs with Ide_Ambiente 2 give the
                            // nfe-homologacao.sefazrs address with that ending.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            // The NFC-e side of RS follows the same switch rule on the
                            // nfce.sefazrs hosts.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                    // AM: only model 55 honours the version switch. The NFC-e branch returns the
                    // version 4 nfce-services address whatever TransmitirNFe4_00 holds.
                    case Tipo_Cod_Estados_IBGE.AM:
                        if (nfe.Ide_ModeloDocumento == "55")
                        {
                            // AM model 55: legacy NfeAutorizacao or NfeAutorizacao4 under
                            // services2, on the nfe host for production and homnfe otherwise.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeAutorizacao" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeAutorizacao");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeAutorizacao4" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeAutorizacao4");// fim ambiente Produção
                        }
                        else
                        {
                            // AM NFC-e: nfce host for Ide_Ambiente 1, homnfce for any other value.
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.am.gov.br/nfce-services/services/NfeAutorizacao4" : "https://homnfce.sefaz.am.gov.br/nfce-services/services/NfeAutorizacao4");// fim ambiente Produção
                        }
                        break;
                    // BA: model 55 uses the state's own sefaz.ba hosts. NFC-e is routed to the
                    // SVRS nfce hosts, the same addresses the shared state group below returns for
                    // NFC-e.
                    case Tipo_Cod_Estados_IBGE.BA:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NfeAutorizacao/NfeAutorizacao.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NfeAutorizacao/NfeAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NFeAutorizacao4/NFeAutorizacao4.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NFeAutorizacao4/NFeAutorizacao4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            // BA NFC-e on SVRS. The version switch still chooses between the
                            // legacy and the version 4 path.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                    // CE ignores the model and TransmitirNFe4_00 entirely. Every CE request gets a
                    // version 4 address, and apart from the environment the only input is the
                    // clock.
                    case Tipo_Cod_Estados_IBGE.CE:
                        // Compares the local current time with dataAlteracaoWSCeara on every call,
                        // so the address changes at that instant without a restart. At or after
                        // it, both environments use SVRS. Before it, production uses the CE host
                        // while homologation already uses the same SVRS address, so the test only
                        // changes the production result.
                        if (DateTime.Now >= dataAlteracaoWSCeara)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ce.gov.br/nfe4/services/NFeAutorizacao4?wsdl" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        break;
                    // GO: the model 55 and NFC-e branches return identical nfe.sefaz.go addresses.
                    // Only the version switch changes the result, choosing between the v2 path and
                    // the version 4 path.
                    case Tipo_Cod_Estados_IBGE.GO:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            // GO legacy and version 4 paths differ in more than the suffix: the
                            // legacy one sits under services/v2 and the version 4 one directly
                            // under services.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeAutorizacao?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeAutorizacao?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeAutorizacao4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeAutorizacao4?wsdl");// fim ambiente Homologação
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeAutorizacao?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeAutorizacao?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeAutorizacao4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeAutorizacao4?wsdl");// fim ambiente Homologação
                        }
                        break;
                    // MG: model 55 honours the version switch on nfe.fazenda.mg. The NFC-e branch
                    // always returns the version 4 nfce address.
                    case Tipo_Cod_Estados_IBGE.MG:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            // MG model 55: the legacy path is NfeAutorizacao and version 4 is
                            // NFeAutorizacao4, both under nfe2/services. Homologation uses the
                            // hnfe host.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NfeAutorizacao" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NfeAutorizacao");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeAutorizacao4" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeAutorizacao4");// fim ambiente Produção
                        }
                        else
                        {
                            // MG NFC-e. TransmitirNFe4_00 is not read on this branch.
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.mg.gov.br/nfce/services/NFeAutorizacao4" : "https://hnfce.fazenda.mg.gov.br/nfce/services/NFeAutorizacao4");// fim ambiente Produção
                        }
                        break;
                    // MS has no model test, so model 55 and NFC-e get the same address. The
                    // version switch also changes the host: nfe.fazenda.ms for legacy and
                    // nfe.sefaz.ms for version 4, with homologation hosts that differ in shape as
                    // well.
                    case Tipo_Cod_Estados_IBGE.MS:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.ms.gov.br/producao/services2/NfeAutorizacao" : "https://homologacao.nfe.ms.gov.br/homologacao/services2/NfeAutorizacao");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ms.gov.br/ws/NFeAutorizacao4" : "https://hom.nfe.sefaz.ms.gov.br/ws/NFeAutorizacao4");// fim ambiente Produção
                        break;
                    // MT: the legacy and version 4 model 55 paths share the nfews/v2 prefix and
                    // differ only in the trailing 4. NFC-e always gets the version 4 nfcews
                    // address.
                    case  Tipo_Cod_Estados_IBGE.MT:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeAutorizacao?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeAutorizacao?wsdl");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeAutorizacao4?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeAutorizacao4?wsdl");// fim ambiente Produção
                        }
                        else
                        {
                            // MT NFC-e: production uses the nfce host and homologation the shared
                            // homologacao.sefaz.mt host with the nfcews path.
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.mt.gov.br/nfcews/services/NfeAutorizacao4" : "https://homologacao.sefaz.mt.gov.br/nfcews/services/NfeAutorizacao4");// fim ambiente Produção
                        }
                        break;
                    // PE: model 55 stays on sefaz.pe hosts and NFC-e goes to the SVRS nfce hosts.
                    // Both honour the version switch.
                    case Tipo_Cod_Estados_IBGE.PE:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NfeAutorizacao?wsdl" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NfeAutorizacao?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NFeAutorizacao4" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NFeAutorizacao4");// fim ambiente produção
                        }// fim if distrubuição em NFe e NFC-e
                        else
                        {
                            // PE NFC-e on SVRS, with the same addresses as the BA and shared-group
                            // NFC-e branches.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                    // PR: with the switch off, the path ends in NFeAutorizacao3 on fazenda.pr.
                    // With it on, the host becomes sefa.pr and the path NFeAutorizacao4. The
                    // version 4 NFC-e addresses carry no ?wsdl suffix, unlike the model 55 ones.
                    case Tipo_Cod_Estados_IBGE.PR:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.pr.gov.br/nfe/NFeAutorizacao3?wsdl" : "https://homologacao.nfe.fazenda.pr.gov.br/nfe/NFeAutorizacao3?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefa.pr.gov.br/nfe/NFeAutorizacao4?wsdl" : "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeAutorizacao4?wsdl");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.pr.gov.br/nfce/NFeAutorizacao3?wsdl" : "https://homologacao.nfce.fazenda.pr.gov.br/nfce/NFeAutorizacao3?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefa.pr.gov.br/nfce/NFeAutorizacao4" : "https://homologacao.nfce.sefa.pr.gov.br/nfce/NFeAutorizacao4");// fim ambiente produção
                        }
                        break;
                    // SP: separate nfe and nfce hosts, each with a legacy and a version 4 path
                    // chosen by TransmitirNFe4_00.
                    case Tipo_Cod_Estados_IBGE.SP:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfeautorizacao.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeautorizacao.asmx");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfeautorizacao4.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeautorizacao4.asmx");// fim ambiente Produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/nfeautorizacao.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/nfeautorizacao.asmx");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/NFeAutorizacao4.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/nfeautorizacao4.asmx");// fim ambiente Produção
                        }
                        break;
                    // MA uses the sefazvirtual hosts and has no model test, so model 55 and NFC-e
                    // resolve alike. Only the environment and the version switch matter.
                    case Tipo_Cod_Estados_IBGE.MA:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NfeAutorizacao/NfeAutorizacao.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NfeAutorizacao/NfeAutorizacao.asmx");// fim ambiente Produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NFeAutorizacao4/NFeAutorizacao4.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NFeAutorizacao4/NFeAutorizacao4.asmx");// fim ambiente Produção
                        break;
                    // Fifteen state codes fall through to one shared block that uses the SVRS
                    // hosts. A state removed from this list without a case of its own would return
                    // the empty string.
                    case Tipo_Cod_Estados_IBGE.RO:
                    case Tipo_Cod_Estados_IBGE.AC:
                    case Tipo_Cod_Estados_IBGE.RR:
                    case Tipo_Cod_Estados_IBGE.PA:
                    case Tipo_Cod_Estados_IBGE.AP:
                    case Tipo_Cod_Estados_IBGE.TO:
                    case Tipo_Cod_Estados_IBGE.PI:
                    case Tipo_Cod_Estados_IBGE.RN:
                    case Tipo_Cod_Estados_IBGE.PB:
                    case Tipo_Cod_Estados_IBGE.AL:
                    case Tipo_Cod_Estados_IBGE.SE:
                    case Tipo_Cod_Estados_IBGE.ES:
                    case Tipo_Cod_Estados_IBGE.RJ:
                    case Tipo_Cod_Estados_IBGE.SC:
                    case Tipo_Cod_Estados_IBGE.DF:
                        // Shared block, model 55: nfe.svrs hosts with the legacy or version 4
                        // path. Example: SC, model 55, switch false, Ide_Ambiente 2 gives the
                        // nfe-homologacao.svrs address ending in NFeAutorizacao.asmx.
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            // Shared block, any other model: nfce.svrs hosts under the same
                            // version rule.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                }//fim switch case

            }// fim do else

            // Empty only when the state code matched no case. Contingency results were returned
            // earlier and never reach this line.
            return URL;
        }// fim método DefineURLAutorizacao

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Ratificar Autorizar a Nota Fiscal Eletrônica
        /// </summary>
        /// <returns>URL Completa do Serviço para Ratificar Autorizar a Nota Fiscal Eletrônica</returns>
        public static string DefineURLAutorizacaoRetorno(NFe nfe)
        {
            // Se Ide_ModeloDocumento for nulo assume que é modelo 55
            if (nfe.Ide_ModeloDocumento == null) nfe.Ide_ModeloDocumento = "55";

            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            // Applies the same model 55 and emission type 6 or 7 diversion rule as
            // DefineURLAutorizacao. Every state branch below mirrors the authorization branch,
            // with NfeRetAutorizacao in place of NfeAutorizacao, so for one document both methods
            // resolve to the same host family.
            if (nfe.Ide_ModeloDocumento == "55" && (nfe.Ide_TipoEmissao == 6 || nfe.Ide_TipoEmissao == 7))
            {// Se estiver em modo de Contingência Svc-AN ou Svc-Rs use o método da contingência
                // Contingency receipt address, chosen by emission type. None of the state logic
                // below runs on this path.
                return DefineURLAutorizacaoRetornoContingencia(nfe);
            }
            else
            {// Senão Prossiga com a determinação normal
                //Escolhe a URL do servidor
                switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente)
                {
                    // RS: nfe.sefazrs for model 55 and nfce.sefazrs otherwise, each with a legacy
                    // and a version 4 receipt path.
                    case Tipo_Cod_Estados_IBGE.RS:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                    // AM: the NFC-e receipt address ignores the version switch, as the AM
                    // authorization branch does.
                    case Tipo_Cod_Estados_IBGE.AM:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeRetAutorizacao" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeRetAutorizacao");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeRetAutorizacao4" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeRetAutorizacao4");// fim ambiente Produção
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.am.gov.br/nfce-services/services/NfeRetAutorizacao4" : "https://homnfce.sefaz.am.gov.br/nfce-services/services/NfeRetAutorizacao4");// fim ambiente Produção
                        }
                        break;
                    // BA: model 55 on sefaz.ba, NFC-e on the SVRS nfce hosts.
                    case Tipo_Cod_Estados_IBGE.BA:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NfeRetAutorizacao/NfeRetAutorizacao.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NfeRetAutorizacao/NfeRetAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                    // CE: the same clock test as in authorization. Before the cutover only
                    // production uses the CE host, and the model and version switch are ignored
                    // either way.
                    case Tipo_Cod_Estados_IBGE.CE:
                        if (DateTime.Now >= dataAlteracaoWSCeara)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ce.gov.br/nfe4/services/NFeRetAutorizacao4?wsdl" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        break;
                    // GO: identical addresses for both model branches. The version switch picks
                    // between the v2 path and the version 4 path.
                    case Tipo_Cod_Estados_IBGE.GO:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeRetAutorizacao?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeRetAutorizacao?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeRetAutorizacao4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeRetAutorizacao4?wsdl");// fim ambiente Homologação
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeRetAutorizacao?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeRetAutorizacao?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeRetAutorizacao4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeRetAutorizacao4?wsdl");// fim ambiente Homologação
                        }
                        break;
                    // MG: model 55 honours the version switch; NFC-e always gets
                    // NFeRetAutorizacao4 on the nfce host.
                    case Tipo_Cod_Estados_IBGE.MG:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NfeRetAutorizacao" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NfeRetAutorizacao");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeRetAutorizacao4" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeRetAutorizacao4");// fim ambiente Produção
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.mg.gov.br/nfce/services/NFeRetAutorizacao4" : "https://hnfce.fazenda.mg.gov.br/nfce/services/NFeRetAutorizacao4");// fim ambiente Produção
                        }
                        break;
                    // MS: no model test. The version switch changes both host and path.
                    case Tipo_Cod_Estados_IBGE.MS:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.ms.gov.br/producao/services2/NfeRetAutorizacao" : "https://homologacao.nfe.ms.gov.br/homologacao/services2/NfeRetAutorizacao");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ms.gov.br/ws/NFeRetAutorizacao4" : "https://hom.nfe.sefaz.ms.gov.br/ws/NFeRetAutorizacao4");// fim ambiente Produção
                        break;
                    // MT: model 55 legacy and version 4 paths differ only by the trailing 4. NFC-e
                    // always gets version 4 on nfcews.
                    case Tipo_Cod_Estados_IBGE.MT:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeRetAutorizacao?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeRetAutorizacao?wsdl");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeRetAutorizacao4?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeRetAutorizacao4?wsdl");// fim ambiente Produção
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.mt.gov.br/nfcews/services/NfeRetAutorizacao4" : "https://homologacao.sefaz.mt.gov.br/nfcews/services/NfeRetAutorizacao4");// fim ambiente Produção
                        }
                        break;
                    // PE: model 55 on sefaz.pe, NFC-e on SVRS.
                    case Tipo_Cod_Estados_IBGE.PE:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NfeRetAutorizacao?wsdl" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NfeRetAutorizacao?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NFeRetAutorizacao4" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NFeRetAutorizacao4");// fim ambiente produção
                        }// fim if distrubuição em NFe e NFC-e
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                    // PR: the legacy path ends in NFeRetAutorizacao3 on fazenda.pr; version 4
                    // moves to sefa.pr.
                    case Tipo_Cod_Estados_IBGE.PR:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.pr.gov.br/nfe/NFeRetAutorizacao3?wsdl" : "https://homologacao.nfe.fazenda.pr.gov.br/nfe/NFeRetAutorizacao3?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefa.pr.gov.br/nfe/NFeRetAutorizacao4?wsdl" : "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeRetAutorizacao4?wsdl");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.pr.gov.br/nfce/NFeRetAutorizacao3?wsdl" : "https://homologacao.nfce.fazenda.pr.gov.br/nfce/NFeRetAutorizacao3?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefa.pr.gov.br/nfce/NFeRetAutorizacao4" : "https://homologacao.nfce.sefa.pr.gov.br/nfce/NFeRetAutorizacao4");// fim ambiente produção
                        }
                        break;
                    // SP: nfe and nfce hosts, each with a legacy or version 4 receipt path chosen
                    // by the switch.
                    case Tipo_Cod_Estados_IBGE.SP:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nferetautorizacao.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nferetautorizacao.asmx");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nferetautorizacao4.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nferetautorizacao4.asmx");// fim ambiente Produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/nferetautorizacao.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/nferetautorizacao.asmx");// fim ambiente Produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/NFeRetAutorizacao4.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/NFeRetAutorizacao4.asmx");// fim ambiente Produção
                        }
                        break;
                    // MA: sefazvirtual hosts, with no model test.
                    case Tipo_Cod_Estados_IBGE.MA:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NfeRetAutorizacao/NfeRetAutorizacao.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NfeRetAutorizacao/NfeRetAutorizacao.asmx");// fim ambiente Produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx");// fim ambiente Produção
                        break;
                    // The same fifteen-state SVRS group as in the authorization method.
                    case Tipo_Cod_Estados_IBGE.RO:
                    case Tipo_Cod_Estados_IBGE.AC:
                    case Tipo_Cod_Estados_IBGE.RR:
                    case Tipo_Cod_Estados_IBGE.PA:
                    case Tipo_Cod_Estados_IBGE.AP:
                    case Tipo_Cod_Estados_IBGE.TO:
                    case Tipo_Cod_Estados_IBGE.PI:
                    case Tipo_Cod_Estados_IBGE.RN:
                    case Tipo_Cod_Estados_IBGE.PB:
                    case Tipo_Cod_Estados_IBGE.AL:
                    case Tipo_Cod_Estados_IBGE.SE:
                    case Tipo_Cod_Estados_IBGE.ES:
                    case Tipo_Cod_Estados_IBGE.RJ:
                    case Tipo_Cod_Estados_IBGE.SC:
                    case Tipo_Cod_Estados_IBGE.DF:
                        // Model 55 on nfe.svrs, any other model on nfce.svrs. The switch chooses
                        // the legacy or the version 4 receipt path.
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx");// fim ambiente produção
                        }
                        break;
                }//fim switch case
            }// fim do else
            // Empty only when the state code matched no case.
            return URL;
        }// fim método DefineURLAutorizacaoRetorno

        /// <summary>
        /// Método para pegar a URL completa do Serviço de Recepção de Eventos
        /// </summary>
        /// <param name="URLNova">Diz se prefere a url oficial do portal nacional https://www.nfe.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx</param>
        /// <returns>URL completa do Serviço de Recepção de Eventos</returns>
        public static string DefineURLEvento(NFe nfe, Boolean URLNova = false)
        {
            // Se Ide_ModeloDocumento for nulo assume que é modelo 55
            if (nfe.Ide_ModeloDocumento == null) nfe.Ide_ModeloDocumento = "55";

            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            // URLNova defaults to false and is read only inside the RS model 55 branch; every
            // other path ignores it. The contingency diversion uses the same model 55 and emission
            // type 6 or 7 rule as authorization.
            if (nfe.Ide_ModeloDocumento == "55" && (nfe.Ide_TipoEmissao == 6 || nfe.Ide_TipoEmissao == 7))
            {// Se estiver em modo de Contingência Svc-AN ou Svc-Rs use o método da contingência
                // Returns the contingency event address. The state switch below and its
                // national-portal default are not reached on this path.
                return DefineURLEventoContingencia(nfe);
            }
            else
            {// Senão Prossiga com a determinação normal
                //Confere estado que está sendo emitido a nota fiscal
                switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente)
                {
                    // RS event reception. This is the only case in the class with three possible
                    // outcomes for one model and environment.
                    case Tipo_Cod_Estados_IBGE.RS:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            // Neither inner if has braces, so the first else pairs with if
                            // (URLNova) and the second with the version test. Traces for model 55:
                            // switch false with URLNova true gives the national portal; switch
                            // false with URLNova false gives the sefazrs legacy address; switch
                            // true gives the sefazrs version 4 address whatever URLNova holds.
                            if (!nfe.TransmitirNFe4_00)
                                if (URLNova)
                                {
                                    // URL do portal nacional
                                    URL = (nfe.Ide_Ambiente == 1 ? "https://www.nfe.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx" : "	https://hom.nfe.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx");
                                }
                                else
                                {
                                    // Legacy RS event address on the state's own host, used when
                                    // URLNova is false.
                                    URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx");
                                }
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx");
                        }
                        else
                        {
                            // RS NFC-e events on nfce.sefazrs. URLNova is not consulted here.
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx");// fim ambiente produção
                        }
                        break;
                    // AM: NFC-e always gets the version 4 RecepcaoEvento4 address under
                    // nfce-services.
                    case Tipo_Cod_Estados_IBGE.AM:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/RecepcaoEvento" : "https://homnfe.sefaz.am.gov.br/services2/services/RecepcaoEvento"); // Ambiente de Produção 
                            else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/RecepcaoEvento4" : "https://homnfe.sefaz.am.gov.br/services2/services/RecepcaoEvento4");
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.am.gov.br/nfce-services/services/RecepcaoEvento4" : "https://homnfce.sefaz.am.gov.br/nfce-services/services/RecepcaoEvento4");
                        }
                        break;
                    // BA: legacy model 55 events sit under the sre path on sefaz.ba, and version 4
                    // events under NFeRecepcaoEvento4. NFC-e goes to SVRS.
                    case Tipo_Cod_Estados_IBGE.BA:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/sre/recepcaoevento.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/sre/recepcaoevento.asmx"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx"); // Ambiente de Produção 
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx");// fim ambiente produção
                        }
                        break;
                    // CE: clock test against dataAlteracaoWSCeara. Before it, production uses the
                    // CE host and homologation SVRS; after it, both use SVRS. Model and version
                    // switch are ignored.
                    case Tipo_Cod_Estados_IBGE.CE:
                        if (DateTime.Now >= dataAlteracaoWSCeara)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ce.gov.br/nfe4/services/NFeRecepcaoEvento4?wsdl" : "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx"); // Ambiente de Produção 
                        break;
                    // GO: both model branches resolve to the same nfe.sefaz.go addresses, chosen
                    // only by environment and version switch.
                    case Tipo_Cod_Estados_IBGE.GO:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/RecepcaoEvento?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/RecepcaoEvento?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeRecepcaoEvento4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeRecepcaoEvento4?wsdl");// fim ambiente Homologação
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/RecepcaoEvento?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/RecepcaoEvento?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeRecepcaoEvento4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeRecepcaoEvento4?wsdl");// fim ambiente Homologação
                        }
                        break;
                    // MG: model 55 honours the version switch; NFC-e always gets version 4.
                    case Tipo_Cod_Estados_IBGE.MG:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/RecepcaoEvento" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/RecepcaoEvento")
                            ; // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeRecepcaoEvento4" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeRecepcaoEvento4"); // Ambiente de Produção 
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.mg.gov.br/nfce/services/NFeRecepcaoEvento4" : "https://hnfce.fazenda.mg.gov.br/nfce/services/NFeRecepcaoEvento4"); // Ambiente de Produção 
                        }
                        break;
                    // MS: no model test. The host differs between legacy and version 4.
                    case Tipo_Cod_Estados_IBGE.MS:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.ms.gov.br/producao/services2/RecepcaoEvento" : "https://homologacao.nfe.ms.gov.br/homologacao/services2/RecepcaoEvento"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ms.gov.br/ws/NFeRecepcaoEvento4" : "https://hom.nfe.sefaz.ms.gov.br/ws/NFeRecepcaoEvento4"); // Ambiente de Produção 
                        break;
                    // MT: the model 55 v2 paths differ only by the trailing 4. NFC-e gets version
                    // 4 on nfcews.
                    case Tipo_Cod_Estados_IBGE.MT:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento4?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento4?wsdl");// fim ambiente Homologação
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.mt.gov.br/nfcews/services/RecepcaoEvento4" : "https://homologacao.sefaz.mt.gov.br/nfcews/services/RecepcaoEvento4");// fim ambiente Homologação
                        }
                        break;
                    // PE: model 55 on sefaz.pe, NFC-e on SVRS.
                    case Tipo_Cod_Estados_IBGE.PE:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/RecepcaoEvento" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/RecepcaoEvento"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NFeRecepcaoEvento4" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NFeRecepcaoEvento4"); // Ambiente de Produção 
                        }// fim if distrubuição em NFe e NFC-e
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx");// fim ambiente produção
                        }
                        break;
                    // PR: legacy uses NFeRecepcaoEvento on fazenda.pr, version 4 uses
                    // NFeRecepcaoEvento4 on sefa.pr.
                    case Tipo_Cod_Estados_IBGE.PR:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.pr.gov.br/nfe/NFeRecepcaoEvento?wsdl" : "https://homologacao.nfe.fazenda.pr.gov.br/nfe/NFeRecepcaoEvento?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefa.pr.gov.br/nfe/NFeRecepcaoEvento4?wsdl" : "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeRecepcaoEvento4?wsdl");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.pr.gov.br/nfce/NFeRecepcaoEvento?wsdl" : "https://homologacao.nfce.fazenda.pr.gov.br/nfce/NFeRecepcaoEvento?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefa.pr.gov.br/nfce/NFeRecepcaoEvento4" : "https://homologacao.nfce.sefa.pr.gov.br/nfce/NFeRecepcaoEvento4");// fim ambiente produção
                        }
                        break;
                    // SP: model 55 and NFC-e each have their own host pair, with the path chosen
                    // by the version switch.
                    case Tipo_Cod_Estados_IBGE.SP:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {

                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/recepcaoevento.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/recepcaoevento.asmx");
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nferecepcaoevento4.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nferecepcaoevento4.asmx");// Ambiente de Produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/recepcaoevento.asmx " : "https://homologacao.nfce.fazenda.sp.gov.br/ws/recepcaoevento.asmx ");
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/NFeRecepcaoEvento4.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/NFeRecepcaoEvento4.asmx"); // Ambiente de Produção 
                        }
                        break;
                    // MA: sefazvirtual hosts, with no model test.
                    case Tipo_Cod_Estados_IBGE.MA:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx"); // Ambiente de Produção 
                        break;
                    // The fifteen-state SVRS group, as in the other lookups.
                    case Tipo_Cod_Estados_IBGE.RO:
                    case Tipo_Cod_Estados_IBGE.AC:
                    case Tipo_Cod_Estados_IBGE.RR:
                    case Tipo_Cod_Estados_IBGE.PA:
                    case Tipo_Cod_Estados_IBGE.AP:
                    case Tipo_Cod_Estados_IBGE.TO:
                    case Tipo_Cod_Estados_IBGE.PI:
                    case Tipo_Cod_Estados_IBGE.RN:
                    case Tipo_Cod_Estados_IBGE.PB:
                    case Tipo_Cod_Estados_IBGE.AL:
                    case Tipo_Cod_Estados_IBGE.SE:
                    case Tipo_Cod_Estados_IBGE.ES:
                    case Tipo_Cod_Estados_IBGE.RJ:
                    case Tipo_Cod_Estados_IBGE.SC:
                    case Tipo_Cod_Estados_IBGE.DF:
                        // Model 55 on nfe.svrs, anything else on nfce.svrs. The switch chooses the
                        // legacy or version 4 path.
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx");// fim ambiente produção
                        }
                        break;
                    // Valor padrão: portal nacional
                    default:
                        // Only this lookup has a default. A state code matching none of the cases,
                        // such as 0, gets the national portal instead of an empty string. The
                        // legacy homologation host is hom, while the version 4 one is hom1.
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.nfe.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx" : "https://hom.nfe.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx" : "https://hom1.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx");// fim ambiente produção
                        break;
                }//fim switch case
            }
            // From the state switch the result is never empty, since every case and the default
            // assign an address. Only the contingency return above can yield an empty string.
            return URL;
        }//fim método DefineURLEvento

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Consultar a Nota Fiscal Eletrônica
        /// </summary>
        /// <returns>URL Completa do Serviço para Consultar a Nota Fiscal Eletrônica</returns>
        public static string DefineURLConsulta(NFe nfe)
        {
            // Se Ide_ModeloDocumento for nulo assume que é modelo 55
            if (nfe.Ide_ModeloDocumento == null) nfe.Ide_ModeloDocumento = "55";

            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            // Protocol query: the same null-model default and the same model 55 plus emission type
            // 6 or 7 diversion as authorization. The legacy path names here are NfeConsulta2 or
            // NFeConsulta3, not names parallel to the authorization ones.
            if (nfe.Ide_ModeloDocumento == "55" && (nfe.Ide_TipoEmissao == 6 || nfe.Ide_TipoEmissao == 7))
            {// Se estiver em modo de Contingência Svc-AN ou Svc-Rs use o método da contingência
                // Returns the contingency protocol-query address, chosen by emission type.
                return DefineURLConsultaContingencia(nfe);
            }
            else
            {// Senão Prossiga com a determinação normal
                //Escolhe a URL do servidor
                switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente)
                {
                    // RS: nfe.sefazrs for model 55, nfce.sefazrs otherwise. Switch false gives
                    // NfeConsulta2 and true gives NfeConsulta4.
                    case Tipo_Cod_Estados_IBGE.RS:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                        }
                        break;
                    // AM: NFC-e ignores the version switch and always gets NfeConsulta4.
                    case Tipo_Cod_Estados_IBGE.AM:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeConsulta2" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeConsulta2")
                                ; // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeConsulta4" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeConsulta4"); // Ambiente de Produção 
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.am.gov.br/nfce-services/services/NfeConsulta4" : "https://homnfce.sefaz.am.gov.br/nfce-services/services/NfeConsulta4"); // Ambiente de Produção 
                        }
                        break;
                    // BA: version 4 model 55 uses NFeConsultaProtocolo4 on sefaz.ba; NFC-e goes to
                    // SVRS.
                    case Tipo_Cod_Estados_IBGE.BA:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NfeConsulta/NfeConsulta.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NfeConsulta/NfeConsulta.asmx"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx"); // Ambiente de Produção 
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                        }
                        break;
                    // CE: the same date test as elsewhere, with the version switch and model
                    // ignored.
                    case Tipo_Cod_Estados_IBGE.CE:
                        if (DateTime.Now >= dataAlteracaoWSCeara)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ce.gov.br/nfe4/services/NFeConsultaProtocolo4?wsdl" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                        break;
                    // GO: the same address for both models. The switch picks v2 NfeConsulta2 or
                    // version 4 NFeConsultaProtocolo4.
                    case Tipo_Cod_Estados_IBGE.GO:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeConsulta2?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeConsulta2?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeConsultaProtocolo4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeConsultaProtocolo4?wsdl");// fim ambiente Homologação
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeConsulta2?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeConsulta2?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeConsultaProtocolo4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeConsultaProtocolo4?wsdl");// fim ambiente Homologação
                        }
                        break;
                    // MG: model 55 honours the switch; NFC-e always gets NFeConsultaProtocolo4.
                    case Tipo_Cod_Estados_IBGE.MG:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NfeConsulta2" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NfeConsulta2"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeConsultaProtocolo4" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeConsultaProtocolo4"); // Ambiente de Produção 
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.mg.gov.br/nfce/services/NFeConsultaProtocolo4" : "https://hnfce.fazenda.mg.gov.br/nfce/services/NFeConsultaProtocolo4"); // Ambiente de Produção 
                        }
                        break;
                    // MS: no model test. The host changes with the version switch.
                    case Tipo_Cod_Estados_IBGE.MS:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.ms.gov.br/producao/services2/NfeConsulta2" : "https://homologacao.nfe.ms.gov.br/homologacao/services2/NfeConsulta2"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ms.gov.br/ws/NFeConsultaProtocolo4" : "https://hom.nfe.sefaz.ms.gov.br/ws/NFeConsultaProtocolo4"); // Ambiente de Produção 
                        break;
                    // MT: model 55 uses NfeConsulta2 or NfeConsulta4 under nfews/v2; NFC-e gets
                    // version 4 on nfcews.
                    case Tipo_Cod_Estados_IBGE.MT:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeConsulta2?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeConsulta2?wsdl");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeConsulta4?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeConsulta4?wsdl");// fim ambiente Homologação
                        }
                        else
                        {
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefaz.mt.gov.br/nfcews/services/NfeConsulta4" : "https://homologacao.sefaz.mt.gov.br/nfcews/services/NfeConsulta4");// fim ambiente Homologação
                        }
                        break;
                    // PE: model 55 on sefaz.pe, NFC-e on SVRS.
                    case Tipo_Cod_Estados_IBGE.PE:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NfeConsulta2" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NfeConsulta2"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NFeConsultaProtocolo4" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NFeConsultaProtocolo4"); // Ambiente de Produção 
                        }// fim if distrubuição em NFe e NFC-e
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                        }
                        break;
                    // PR: legacy NFeConsulta3 on fazenda.pr, version 4 NFeConsultaProtocolo4 on
                    // sefa.pr.
                    case Tipo_Cod_Estados_IBGE.PR:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.pr.gov.br/nfe/NFeConsulta3?wsdl" : "https://homologacao.nfe.fazenda.pr.gov.br/nfe/NFeConsulta3?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefa.pr.gov.br/nfe/NFeConsultaProtocolo4?wsdl" : "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeConsultaProtocolo4?wsdl");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.pr.gov.br/nfce/NFeConsulta3?wsdl" : "https://homologacao.nfce.fazenda.pr.gov.br/nfce/NFeConsulta3?wsdl");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.sefa.pr.gov.br/nfce/NFeConsultaProtocolo4" : "https://homologacao.nfce.sefa.pr.gov.br/nfce/NFeConsultaProtocolo4");// fim ambiente produção
                        }
                        break;
                    // SP: separate nfe and nfce hosts, with the legacy nfeconsulta2 path or the
                    // version 4 protocol path.
                    case Tipo_Cod_Estados_IBGE.SP:
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfeconsulta2.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeconsulta2.asmx"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfeconsultaprotocolo4.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeconsultaprotocolo4.asmx"); // Ambiente de Produção 
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/nfeconsulta2.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/nfeconsulta2.asmx"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/NFeConsultaProtocolo4.asmx " : "https://homologacao.nfce.fazenda.sp.gov.br/ws/NFeConsultaProtocolo4.asmx"); // Ambiente de Produção 
                        }
                        break;
                    // MA: sefazvirtual hosts, with no model test.
                    case Tipo_Cod_Estados_IBGE.MA:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NfeConsulta2/NfeConsulta2.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NfeConsulta2/NfeConsulta2.asmx"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx"); // Ambiente de Produção 
                        break;
                    // The fifteen-state SVRS group.
                    case Tipo_Cod_Estados_IBGE.RO:
                    case Tipo_Cod_Estados_IBGE.AC:
                    case Tipo_Cod_Estados_IBGE.RR:
                    case Tipo_Cod_Estados_IBGE.PA:
                    case Tipo_Cod_Estados_IBGE.AP:
                    case Tipo_Cod_Estados_IBGE.TO:
                    case Tipo_Cod_Estados_IBGE.PI:
                    case Tipo_Cod_Estados_IBGE.RN:
                    case Tipo_Cod_Estados_IBGE.PB:
                    case Tipo_Cod_Estados_IBGE.AL:
                    case Tipo_Cod_Estados_IBGE.SE:
                    case Tipo_Cod_Estados_IBGE.ES:
                    case Tipo_Cod_Estados_IBGE.RJ:
                    case Tipo_Cod_Estados_IBGE.SC:
                    case Tipo_Cod_Estados_IBGE.DF:
                        // Model 55 on nfe.svrs, other models on nfce.svrs. The switch chooses
                        // NfeConsulta2 or NfeConsulta4.
                        if (nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx");// fim ambiente produção
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente produção
                        }
                        else
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta2.asmx");// fim ambiente Homologação
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx");// fim ambiente Homologação
                        }
                        break;
                }//fim switch case
            }// Fim do else contingência
            // Empty only when the state code matched no case.
            return URL;
        }// fim método DefineURLConsulta

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Inutilizar a Numeração da Nota Fiscal Eletrônica
        /// </summary>
        /// <returns>URL Completa do Serviço para Inutilizar a Numeração da Nota Fiscal Eletrônica</returns>
        public static string DefineURLInutilizacao(InutilizacaoNumeracaoNFe inutilNumNfe)
        {
            // Se Modelo for nulo assume que é modelo 55
            if (inutilNumNfe.Modelo == null) inutilNumNfe.Modelo = "55";

            //Atribui a string vazia para verificar no final se a URL foi preenchida corretamente
            string URL = string.Empty;
            //Escolhe a URL do servidor
            switch ((Tipo_Cod_Estados_IBGE)inutilNumNfe.CodUf)
            {
                // Number-range voiding reads CodUf, Modelo, Ambiente and TransmitirNFe4_00 from
                // the InutilizacaoNumeracaoNFe argument. It has no contingency diversion, so every
                // call is resolved by state. A null Modelo has already been replaced with "55" on
                // the caller's object. RS uses sefazrs hosts with nfeinutilizacao2 or
                // nfeinutilizacao4.
                case Tipo_Cod_Estados_IBGE.RS:
                    // Exact "55" comparison; any other non-null model takes the NFC-e branch.
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx");// fim ambiente produção
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    }
                    else
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx");// fim ambiente produção
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx" : "https://nfce-homologacao.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    }
                    break;
                // AM: NFC-e ignores the switch and gets NfeInutilizacao4.
                case Tipo_Cod_Estados_IBGE.AM:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeInutilizacao2" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeInutilizacao2"); // Ambiente de Produção 
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeInutilizacao4" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeInutilizacao4"); // Ambiente de Produção 
                    }
                    else
                    {
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.sefaz.am.gov.br/nfce-services/services/NfeInutilizacao4" : "https://homnfce.sefaz.am.gov.br/nfce-services/services/NfeInutilizacao4"); // Ambiente de Produção 
                    }
                    break;
                // BA: model 55 on sefaz.ba with the legacy or the version 4 path.
                case Tipo_Cod_Estados_IBGE.BA:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NfeInutilizacao/NfeInutilizacao.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NfeInutilizacao/NfeInutilizacao.asmx"); // Ambiente de Produção 
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NFeInutilizacao4/NFeInutilizacao4.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NFeInutilizacao4/NFeInutilizacao4.asmx"); // Ambiente de Produção 
                    }
                    else
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NfeInutilizacao/NfeInutilizacao.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NfeInutilizacao/NfeInutilizacao.asmx");// fim ambiente produção
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    }
                    break;
                // CE: the same date test as elsewhere. Modelo and the version switch are ignored,
                // so every CE voiding request gets a version 4 path.
                case Tipo_Cod_Estados_IBGE.CE:
                    if (DateTime.Now >= dataAlteracaoWSCeara)
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    else
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.ce.gov.br/nfe4/services/NFeInutilizacao4?wsdl" : "https://nfe-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    break;
                // GO: both model branches give the same addresses.
                case Tipo_Cod_Estados_IBGE.GO:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeInutilizacao2?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeInutilizacao2?wsdl");// fim ambiente Homologação
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeInutilizacao4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeInutilizacao4?wsdl");// fim ambiente Homologação
                    }
                    else
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeInutilizacao2?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeInutilizacao2?wsdl");// fim ambiente Homologação
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeInutilizacao4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeInutilizacao4?wsdl");// fim ambiente Homologação
                    }
                    break;
                // MG: model 55 honours the switch; NFC-e always gets version 4.
                case Tipo_Cod_Estados_IBGE.MG:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NfeInutilizacao2" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NfeInutilizacao2"); // Ambiente de Produção 
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeInutilizacao4" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeInutilizacao4"); // Ambiente de Produção 
                    }
                    else
                    {
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.fazenda.mg.gov.br/nfce/services/NFeInutilizacao4" : "https://hnfce.fazenda.mg.gov.br/nfce/services/NFeInutilizacao4"); // Ambiente de Produção 
                    }
                    break;
                // MS: no model test. The host changes with the switch.
                case Tipo_Cod_Estados_IBGE.MS:
                    if (!inutilNumNfe.TransmitirNFe4_00)
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.fazenda.ms.gov.br/producao/services2/NfeInutilizacao2" : "https://homologacao.nfe.ms.gov.br/homologacao/services2/NfeInutilizacao2"); // Ambiente de Produção 
                    else
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.ms.gov.br/ws/NFeInutilizacao4" : "https://hom.nfe.sefaz.ms.gov.br/ws/NFeInutilizacao4"); // Ambiente de Produção 
                    break;
                // MT: model 55 gets the legacy or version 4 path under nfews/v2; NFC-e gets
                // version 4 on nfcews.
                case Tipo_Cod_Estados_IBGE.MT:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeInutilizacao2?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeInutilizacao2?wsdl");// fim ambiente Homologação
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeInutilizacao4?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeInutilizacao4?wsdl");// fim ambiente Homologação
                    }
                    else
                    {
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.sefaz.mt.gov.br/nfcews/services/NfeInutilizacao4" : "https://homologacao.sefaz.mt.gov.br/nfcews/services/NfeInutilizacao4");// fim ambiente Homologação
                    }
                    break;
                // PE: model 55 on sefaz.pe, NFC-e on SVRS.
                case Tipo_Cod_Estados_IBGE.PE:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NfeInutilizacao2" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NfeInutilizacao2"); // Ambiente de Produção
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NFeInutilizacao4" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NFeInutilizacao4"); // Ambiente de Produção
                    }// fim if distrubuição em NFe e NFC-e
                    else
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx");// fim ambiente produção
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    }
                    break;
                // PR: legacy NFeInutilizacao3 on fazenda.pr, version 4 on sefa.pr.
                case Tipo_Cod_Estados_IBGE.PR:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.fazenda.pr.gov.br/nfe/NFeInutilizacao3?wsdl" : "https://homologacao.nfe.fazenda.pr.gov.br/nfe/NFeInutilizacao3?wsdl");// fim ambiente Homologação
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.sefa.pr.gov.br/nfe/NFeInutilizacao4?wsdl" : "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeInutilizacao4?wsdl");// fim ambiente Homologação
                    }
                    else
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.fazenda.pr.gov.br/nfce/NFeInutilizacao3?wsdl" : "https://homologacao.nfce.fazenda.pr.gov.br/nfce/NFeInutilizacao3?wsdl");// fim ambiente Homologação
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.sefa.pr.gov.br/nfce/NFeInutilizacao4" : "https://homologacao.nfce.sefa.pr.gov.br/nfce/NFeInutilizacao4");// fim ambiente Homologação
                    }
                    break;
                // SP: nfe and nfce hosts, each with the nfeinutilizacao2 path or the version 4
                // path.
                case Tipo_Cod_Estados_IBGE.SP:
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfeinutilizacao2.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeinutilizacao2.asmx"); // Ambiente de Produção 
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfeinutilizacao4.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeinutilizacao4.asmx"); // Ambiente de Produção 
                    }
                    else
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/nfeinutilizacao2.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/nfeinutilizacao2.asmx"); // Ambiente de Produção 
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.fazenda.sp.gov.br/ws/NFeInutilizacao4.asmx" : "https://homologacao.nfce.fazenda.sp.gov.br/ws/NFeInutilizacao4.asmx"); // Ambiente de Produção 
                    }
                    break;
                // MA: sefazvirtual hosts, with no model test.
                case Tipo_Cod_Estados_IBGE.MA:
                    if (!inutilNumNfe.TransmitirNFe4_00)
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NfeInutilizacao2/NfeInutilizacao2.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NfeInutilizacao2/NfeInutilizacao2.asmx"); // Ambiente de Produção 
                    else
                        URL = (inutilNumNfe.Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NFeInutilizacao4/NFeInutilizacao4.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NFeInutilizacao4/NFeInutilizacao4.asmx"); // Ambiente de Produção 
                    break;
                // The fifteen-state SVRS group.
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.RR:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.PI:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.ES:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.DF:
                    // Model 55 on nfe.svrs, other models on nfce.svrs.
                    if (inutilNumNfe.Modelo.Equals("55"))
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx");// fim ambiente produção
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    }
                    else
                    {
                        if (!inutilNumNfe.TransmitirNFe4_00)
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao2.asmx");// fim ambiente produção
                        else
                            URL = (inutilNumNfe.Ambiente == 1 ? "https://nfce.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx" : "https://nfce-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx");// fim ambiente produção
                    }
                    break;
            }//fim switch case

            // Empty only when CodUf matched no case; this switch has no default.
            return URL;
        }// fim método DefineURLInutilizacao

        /// <summary>
        /// Método para pegar a URL completa do Serviço para Consultar o Status do Serviço
        /// </summary>
        /// <returns>URL Completa do Serviço para Consultar o Status do Serviço</returns>
        public static string DefineURLConsultaStatus(NFe nfe)
        {
            //Atribui a string vazia para verificar no final se a URL foi prrenchida corretamente
            string URL = string.Empty;
            // Unlike the other document lookups, this diversion does not check the model, and the
            // model is never defaulted. Emission type 6 or 7 alone sends the call to the
            // contingency status method.
            if (nfe.Ide_TipoEmissao == 6 || nfe.Ide_TipoEmissao == 7)
            {// Se estiver em modo de Contingência Svc-AN ou Svc-Rs use o método da contingência
                // Returns the contingency status address, chosen by emission type.
                return DefineURLConsultaStatusContingencia(nfe);
            }
            else
            {// Senão Prossiga com a determinação normal
                //Escolhe a URL do servidor
                switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente)
                {
                    // Most states here ignore the model and return their model 55 status host for
                    // NFC-e too; only MG splits by model. RS uses NfeStatusServico2 or
                    // NfeStatusServico4 on nfe.sefazrs.
                    case Tipo_Cod_Estados_IBGE.RS:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico2.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico2.asmx");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx" : "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx");// fim ambiente produção
                        break;
                    // AM: the same address for both models, chosen by the version switch.
                    case Tipo_Cod_Estados_IBGE.AM:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeStatusServico2" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeStatusServico2");// fim ambiente Produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.am.gov.br/services2/services/NfeStatusServico4" : "https://homnfe.sefaz.am.gov.br/services2/services/NfeStatusServico4");// fim ambiente Produção
                        break;
                    // BA: sefaz.ba with the legacy or version 4 status path.
                    case Tipo_Cod_Estados_IBGE.BA:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NfeStatusServico/NfeStatusServico.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NfeStatusServico/NfeStatusServico.asmx"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ba.gov.br/webservices/NFeStatusServico4/NFeStatusServico4.asmx" : "https://hnfe.sefaz.ba.gov.br/webservices/NFeStatusServico4/NFeStatusServico4.asmx"); // Ambiente de Produção 
                        break;
                    // CE: the same date test as elsewhere; always a version 4 path.
                    case Tipo_Cod_Estados_IBGE.CE:
                        if (DateTime.Now >= dataAlteracaoWSCeara)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ce.gov.br/nfe4/services/NFeStatusServico4?wsdl" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx");// fim ambiente produção
                        break;
                    // GO: the v2 path or the version 4 path, chosen by the switch.
                    case Tipo_Cod_Estados_IBGE.GO:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/v2/NfeStatusServico2?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/v2/NfeStatusServico2?wsdl");// fim ambiente Homologação
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.go.gov.br/nfe/services/NFeStatusServico4?wsdl" : "https://homolog.sefaz.go.gov.br/nfe/services/NFeStatusServico4?wsdl");// fim ambiente Homologação
                        break;
                    case Tipo_Cod_Estados_IBGE.MG:
                        // Guards against null and blank values because this method never defaults
                        // the model. A null, empty or whitespace model takes the NFC-e branch, as
                        // does any value other than exactly "55".
                        if (!string.IsNullOrWhiteSpace(nfe.Ide_ModeloDocumento) &&  nfe.Ide_ModeloDocumento.Equals("55"))
                        {
                            if (!nfe.TransmitirNFe4_00)
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NfeStatus2" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NfeStatusServico2"); // Ambiente de Produção 
                            else
                                URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeStatusServico4" : "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeStatusServico4"); // Ambiente de Produção 
                        }
                        else
                        {
                            // MG NFC-e status, always version 4.
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfce.fazenda.mg.gov.br/nfce/services/NFeStatusServico4" : "https://hnfce.fazenda.mg.gov.br/nfce/services/NFeStatusServico4");// fim ambiente Homologação
                        }
                        break;
                    // MS: host and path change with the version switch.
                    case Tipo_Cod_Estados_IBGE.MS:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.ms.gov.br/producao/services2/NfeStatusServico2" : "https://homologacao.nfe.ms.gov.br/homologacao/services2/NfeStatusServico2"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.ms.gov.br/ws/NFeStatusServico4" : "https://hom.nfe.sefaz.ms.gov.br/ws/NFeStatusServico4"); // Ambiente de Produção 
                        break;
                    // MT: v2 legacy or version 4 status path; no model test.
                    case  Tipo_Cod_Estados_IBGE.MT:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeStatusServico2?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeStatusServico2?wsdl");// fim ambiente Homologação
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeStatusServico4?wsdl" : "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeStatusServico4?wsdl");// fim ambiente Homologação
                        break;
                    // PE: sefaz.pe for both models.
                    case Tipo_Cod_Estados_IBGE.PE:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NfeStatusServico2" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NfeStatusServico2"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefaz.pe.gov.br/nfe-service/services/NFeStatusServico4" : "https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NFeStatusServico4"); // Ambiente de Produção 
                        break;
                    // PR: NFeStatusServico3 on fazenda.pr or NFeStatusServico4 on sefa.pr.
                    case Tipo_Cod_Estados_IBGE.PR:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.pr.gov.br/nfe/NFeStatusServico3?wsdl" : "https://homologacao.nfe.fazenda.pr.gov.br/nfe/NFeStatusServico3?wsdl");// fim ambiente Homologação
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.sefa.pr.gov.br/nfe/NFeStatusServico4?wsdl" : "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeStatusServico4?wsdl");// fim ambiente Homologação
                        break;
                    // SP: here the nfe host serves both models, unlike the other SP lookups, which
                    // route NFC-e to nfce.
                    case Tipo_Cod_Estados_IBGE.SP:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfestatusservico2.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfestatusservico2.asmx"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.fazenda.sp.gov.br/ws/nfestatusservico4.asmx" : "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfestatusservico4.asmx"); // Ambiente de Produção 
                        break;
                    // MA: sefazvirtual, with the status path chosen by the switch.
                    case Tipo_Cod_Estados_IBGE.MA:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NfeStatusServico2/NfeStatusServico2.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NfeStatusServico2/NfeStatusServico2.asmx"); // Ambiente de Produção 
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://www.sefazvirtual.fazenda.gov.br/NFeStatusServico4/NFeStatusServico4.asmx" : "https://hom.sefazvirtual.fazenda.gov.br/NFeStatusServico4/NFeStatusServico4.asmx"); // Ambiente de Produção 
                        break;
                    // The fifteen-state group on nfe.svrs. NFC-e status also goes to the nfe host,
                    // not to nfce.svrs.
                    case Tipo_Cod_Estados_IBGE.RO:
                    case Tipo_Cod_Estados_IBGE.AC:
                    case Tipo_Cod_Estados_IBGE.RR:
                    case Tipo_Cod_Estados_IBGE.PA:
                    case Tipo_Cod_Estados_IBGE.AP:
                    case Tipo_Cod_Estados_IBGE.TO:
                    case Tipo_Cod_Estados_IBGE.PI:
                    case Tipo_Cod_Estados_IBGE.RN:
                    case Tipo_Cod_Estados_IBGE.PB:
                    case Tipo_Cod_Estados_IBGE.AL:
                    case Tipo_Cod_Estados_IBGE.SE:
                    case Tipo_Cod_Estados_IBGE.ES:
                    case Tipo_Cod_Estados_IBGE.RJ:
                    case Tipo_Cod_Estados_IBGE.SC:
                    case Tipo_Cod_Estados_IBGE.DF:
                        if (!nfe.TransmitirNFe4_00)
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico2.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico2.asmx");// fim ambiente produção
                        else
                            URL = (nfe.Ide_Ambiente == 1 ? "https://nfe.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx" : "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx");// fim ambiente produção
                        break;
                }//fim switch case
            }// Fim do else contingencia
            // Empty only when the state code matched no case.
            return URL;
        }// fim método DefineURLConsultaStatus

        /// <summary>
        /// Método para pegar a URL completa do Serviço de Consulta Cadastro de Contribuinte
        /// </summary>
        /// <returns>URL Completa do Serviço de Consulta Cadastro de Contribuinte</returns>
        public static string DefineURLConsultaCadastro(CadastroContribuinte cc)
        {
            //Atribui a string vazia para verificar no final se a URL foi prrenchida corretamente
            string URL = string.Empty;
            //Escolhe a URL do servidor
            switch ((Tipo_Cod_Estados_IBGE)cc.CodUF)
            {
                // The taxpayer lookup reads only CodUF and TransmitirNFe4_00. There is no
                // environment choice, so every address is the production one, and there is no
                // contingency or model handling. RS uses cad.sefazrs with cadconsultacadastro2 or
                // cadconsultacadastro4.
                case Tipo_Cod_Estados_IBGE.RS:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://cad.sefazrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro2.asmx";
                    else
                        URL = "https://cad.sefazrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro4.asmx";
                    break;
                // AM ignores the version switch and always returns the legacy cadconsultacadastro2
                // address.
                case Tipo_Cod_Estados_IBGE.AM:
                    URL = "https://nfe.sefaz.am.gov.br/services2/services/cadconsultacadastro2";
                    break;
                // BA: the legacy path sits under nfenw and the version 4 path under
                // CadConsultaCadastro4.
                case Tipo_Cod_Estados_IBGE.BA:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.sefaz.ba.gov.br/webservices/nfenw/CadConsultaCadastro2.asmx";
                    else
                        URL = "https://nfe.sefaz.ba.gov.br/webservices/CadConsultaCadastro4/CadConsultaCadastro4.asmx";
                    break;
                // CE here uses the CE host for either version and does not read
                // dataAlteracaoWSCeara, unlike every other CE branch in this class.
                case Tipo_Cod_Estados_IBGE.CE:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.sefaz.ce.gov.br/nfe2/services/CadConsultaCadastro2?wsdl";
                    else
                        URL = "https://nfe.sefaz.ce.gov.br/nfe4/services/CadConsultaCadastro4?wsdl";
                    break;
                // ES has its own host for this lookup, so it is absent from the SVRS group below,
                // unlike in the other lookups.
                case Tipo_Cod_Estados_IBGE.ES:
                    URL = "https://app.sefaz.es.gov.br/ConsultaCadastroService/CadConsultaCadastro2.asmx";
                    break;
                case Tipo_Cod_Estados_IBGE.GO:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.sefaz.go.gov.br/nfe/services/v2/CadConsultaCadastro2?wsdl";
                    else
                        URL = "https://nfe.sefaz.go.gov.br/nfe/services/CadConsultaCadastro4?wsdl";
                    break;
                case Tipo_Cod_Estados_IBGE.MG:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/cadconsultacadastro2";
                    else
                        URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/CadConsultaCadastro4";
                    break;
                // MA uses a state host here rather than sefazvirtual, and ignores the version
                // switch.
                case Tipo_Cod_Estados_IBGE.MA:
                    URL = "https://sistemas.sefaz.ma.gov.br/wscadastro/CadConsultaCadastro2?wsdl"; break;
                case Tipo_Cod_Estados_IBGE.MS:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.fazenda.ms.gov.br/producao/services2/CadConsultaCadastro2";
                    else
                        URL = "https://nfe.sefaz.ms.gov.br/ws/CadConsultaCadastro4";
                    break;
                case Tipo_Cod_Estados_IBGE.MT:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/CadConsultaCadastro2?wsdl";
                    else
                        URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/CadConsultaCadastro4?wsdl";
                    break;
                // PE ignores the version switch and always returns the legacy address.
                case Tipo_Cod_Estados_IBGE.PE:
                    URL = "https://nfe.sefaz.pe.gov.br/nfe-service/services/CadConsultaCadastro2";
                    break;
                case Tipo_Cod_Estados_IBGE.PR:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.fazenda.pr.gov.br/nfe/CadConsultaCadastro2?wsdl";
                    else
                        URL = "https://nfe.sefa.pr.gov.br/nfe/CadConsultaCadastro4?wsdl";
                    break;
                case Tipo_Cod_Estados_IBGE.SP:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://nfe.fazenda.sp.gov.br/ws/cadconsultacadastro2.asmx";
                    else
                        URL = "https://nfe.fazenda.sp.gov.br/ws/cadconsultacadastro4.asmx";
                    break;
                // PI is assigned the empty string, which callers cannot tell apart from an
                // unmatched state code. PI is also left out of the SVRS group below.
                case Tipo_Cod_Estados_IBGE.PI:
                    URL = "";
                    break;
                // Thirteen state codes share the cad.svrs hosts. ES and PI, which belong to the
                // group in the other lookups, are handled above.
                case Tipo_Cod_Estados_IBGE.RO:
                case Tipo_Cod_Estados_IBGE.AC:
                case Tipo_Cod_Estados_IBGE.RR:
                case Tipo_Cod_Estados_IBGE.PA:
                case Tipo_Cod_Estados_IBGE.AP:
                case Tipo_Cod_Estados_IBGE.TO:
                case Tipo_Cod_Estados_IBGE.RN:
                case Tipo_Cod_Estados_IBGE.PB:
                case Tipo_Cod_Estados_IBGE.AL:
                case Tipo_Cod_Estados_IBGE.SE:
                case Tipo_Cod_Estados_IBGE.RJ:
                case Tipo_Cod_Estados_IBGE.SC:
                case Tipo_Cod_Estados_IBGE.DF:
                    if (!cc.TransmitirNFe4_00)
                        URL = "https://cad.svrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro2.asmx";
                    else
                        URL = "https://cad.svrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro4.asmx";
                    break;
            }//fim switch case

            // Empty for PI and for any state code that matches no case.
            return URL;
        }// fim método DefineURLConsultaCadastro

        /// <summary>
        /// Método para pegar a URL completa dos Serviços de Distribuição de Documetnos Fiscais
        /// </summary>
        /// <returns>URL Completa do Serviço de Distribuição de Documetnos Fiscais</returns>
        public static string DefineURLDownloadDFe(DownloadDocFiscais docFisc)
        {
            // Adapter overload: it copies only Ambiente into a new DistribuicaoDFe and delegates.
            // No other data on docFisc affects the address.
            return DefineURLDownloadDFe(new Entidade.DistribuicaoDFe { Ambiente = docFisc.Ambiente });
        }

        /// <summary>
        /// The state is not read; Ambiente alone decides between the two national addresses.
        /// </summary>
        public static string DefineURLDownloadDFe(Entidade.DistribuicaoDFe docFisc)
        {
            // Valor Padrão para os 2 ambientes
            if (docFisc.Ambiente == 1)
            {   // Ambiente de Produção
                // Ambiente exactly 1 gives the www1 production host.
                return "https://www1.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx";
            }
            else
            {   // Ambiente de Homologação
                // Any other Ambiente value, including 0, returns the hom1 homologation address.
                return "https://hom1.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx";
            }
        }//fim método DefineURLDownloadDFe

        /// <summary>
        /// URL of the national NF-e download service (NfeDownloadNF) by environment.
        /// </summary>
        public static string DefineURLDownload(NFeDownload nfeDownload)
        {
            // The choice depends only on the environment, with no state, model or version input; 1
            // gives the www production host.
            if (nfeDownload.Ambiente == 1)
                return "https://www.nfe.fazenda.gov.br/NfeDownloadNF/NfeDownloadNF.asmx";

            // Every other Ambiente value falls through to the hom host.
            return "https://hom.nfe.fazenda.gov.br/NfeDownloadNF/NfeDownloadNF.asmx";
        }
    }// fim da classe WebServiceURL
}// fimnamespace Classe WebServiceURL
