/*
 * Static lookups that return the web-service endpoint for each MDF-e operation. Each lookup reads
 * only Ide_Ambiente: the value 1 selects one host, and any other value selects the second host.
 */
using Jalritor.MDF_e.Entidade;

namespace Jalritor.MDF_e
{
    public class WebServiceURL
    {
        /// <summary>
        /// Returns the endpoint of the service-status check.
        /// </summary>
        public static string DefineURLConsultaStatus(MDFe nfe)
        {
            string url = string.Empty;

            url = nfe.Ide_Ambiente == 1 ? "https://mdfe.svrs.rs.gov.br/ws/MDFeStatusServico/MDFeStatusServico.asmx" : "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeStatusServico/MDFeStatusServico.asmx";

            return url;
        }

        public static string DefineURLRecepcao(MDFe mdfe)
        {
            string url = string.Empty;

            // Returns the endpoint of the synchronous submission service.
            url = mdfe.Ide_Ambiente == 1 ? "https://mdfe.svrs.rs.gov.br/ws/MDFeRecepcaoSinc/MDFeRecepcaoSinc.asmx" : "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeRecepcaoSinc/MDFeRecepcaoSinc.asmx";

            return url;
        }

        public static string DefineURLRecepcaoRetorno(MDFe mdfe)
        {
            string url = string.Empty;

            // Returns the endpoint for fetching the result of a submission.
            url = mdfe.Ide_Ambiente == 1 ? "https://mdfe.svrs.rs.gov.br/ws/MDFeRetRecepcao/MDFeRetRecepcao.asmx" : "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeRetRecepcao/MDFeRetRecepcao.asmx";

            return url;
        }

        /// <summary>
        /// ConsultaMDFe uses this endpoint for the situation query.
        /// </summary>
        public static string DefineURLConsulta(MDFe mdfe)
        {
            string url = string.Empty;

            url = mdfe.Ide_Ambiente == 1 ? "https://mdfe.svrs.rs.gov.br/ws/MDFeConsulta/MDFeConsulta.asmx" : "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeConsulta/MDFeConsulta.asmx";

            return url;
        }

        /// <summary>
        /// Returns the endpoint where events such as closing and cancellation are sent.
        /// </summary>
        public static string DefineURLEvento(MDFe mdfe)
        {
            string url = string.Empty;

            url = mdfe.Ide_Ambiente == 1 ? "https://mdfe.svrs.rs.gov.br/ws/MDFeRecepcaoEvento/MDFeRecepcaoEvento.asmx" : "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeRecepcaoEvento/MDFeRecepcaoEvento.asmx";

            return url;
        }

        /// <summary>
        /// Returns the base address used for the MDF-e QR code.
        /// </summary>
        public static string URLQRCode(MDFe mdfe)
        {
            string url = string.Empty;

            if (mdfe.Ide_Ambiente == 1) //Produção
                url = "https://dfe-portal.svrs.rs.gov.br/mdfe/QRCode";
            else
                url = "https://dfe-portal.svrs.rs.gov.br/mdfe/QRCode";

            return url;
        }
    }
}
