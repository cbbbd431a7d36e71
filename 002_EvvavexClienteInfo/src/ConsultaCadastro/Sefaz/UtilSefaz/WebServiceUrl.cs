/*
 * Maps a state to the address of its registration query web service. Twelve states have their own
 * endpoint, fourteen share the SVRS endpoint, and PI gets an empty string. A value outside the
 * enum also falls through to the empty string.
 */
namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.UtilSefaz
{
    internal class WebServiceUrl
    {
        public string DefineURLConsultaCadastro(Enumerados.EstadosBrasileiros_IBGE estadosBrasileiros_IBGE)
        {
            var url = string.Empty;

            switch (estadosBrasileiros_IBGE)
            {
                case Enumerados.EstadosBrasileiros_IBGE.AM:
                    url = "https://nfe.sefaz.am.gov.br/services2/services/cadconsultacadastro2";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.BA:
                    url = "https://nfe.sefaz.ba.gov.br/webservices/CadConsultaCadastro4/CadConsultaCadastro4.asmx";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.CE:
                    url = "https://nfe.sefaz.ce.gov.br/nfe4/services/CadConsultaCadastro4?wsdl";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.ES:
                    url = "https://app.sefaz.es.gov.br/ConsultaCadastroService/CadConsultaCadastro2.asmx";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.GO:
                    url = "https://nfe.sefaz.go.gov.br/nfe/services/CadConsultaCadastro4?wsdl";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.MG:
                    url = "https://nfe.fazenda.mg.gov.br/nfe2/services/CadConsultaCadastro4";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.MA:
                    url = "https://sistemas.sefaz.ma.gov.br/wscadastro/CadConsultaCadastro2?wsdl";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.MS:
                    url = "https://nfe.sefaz.ms.gov.br/ws/CadConsultaCadastro4";
                    break;

                // Transmissao recognizes this host by its name to leave out the SOAPAction header,
                // so the host text must stay as it is.
                case Enumerados.EstadosBrasileiros_IBGE.MT:
                    url = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/CadConsultaCadastro4?wsdl";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.PE:
                    url = "https://nfe.sefaz.pe.gov.br/nfe-service/services/CadConsultaCadastro4?wsdl";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.PR:
                    url = "https://nfe.sefa.pr.gov.br/nfe/CadConsultaCadastro4?wsdl";
                    break;

                case Enumerados.EstadosBrasileiros_IBGE.SP:
                    url = "https://nfe.fazenda.sp.gov.br/ws/cadconsultacadastro4.asmx";
                    break;

                //Casos em que o Estado não atende a consulta cadastro
                case Enumerados.EstadosBrasileiros_IBGE.PI:
                    // Nothing here rejects the empty string. Consultar still builds and validates
                    // the body, then passes the empty URL to Transmissao. There the request cannot
                    // be created, and Consultar reports the failure as status 5.
                    url = "";
                    break;

                //Casos que serão usados a consulta do RS (SRVS)
                case Enumerados.EstadosBrasileiros_IBGE.RO:
                case Enumerados.EstadosBrasileiros_IBGE.AC:
                case Enumerados.EstadosBrasileiros_IBGE.RR:
                case Enumerados.EstadosBrasileiros_IBGE.PA:
                case Enumerados.EstadosBrasileiros_IBGE.AP:
                case Enumerados.EstadosBrasileiros_IBGE.TO:
                case Enumerados.EstadosBrasileiros_IBGE.RN:
                case Enumerados.EstadosBrasileiros_IBGE.PB:
                case Enumerados.EstadosBrasileiros_IBGE.AL:
                case Enumerados.EstadosBrasileiros_IBGE.SE:
                case Enumerados.EstadosBrasileiros_IBGE.RJ:
                case Enumerados.EstadosBrasileiros_IBGE.SC:
                case Enumerados.EstadosBrasileiros_IBGE.RS:
                case Enumerados.EstadosBrasileiros_IBGE.DF:
                    url = "https://cad.svrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro4.asmx";
                    break;
            }

            // Each URL is returned exactly as stored, including the suffix some entries carry
            // after the service path.
            return url;
        }
    }
}
