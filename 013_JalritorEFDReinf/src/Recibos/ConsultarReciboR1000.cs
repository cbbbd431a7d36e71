/*
 * Queries the receipt of an R1000 event. The constructor copies the certificate, environment and
 * event id from the service object. Consultar builds a base URL from the environment and an API
 * path from the event code plus the contributor's inscription. It then transmits with the
 * certificate and hands the XML reply to ProcessarRetornoConsulta.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR1000
    {
        private X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        private CodigoEvento _codigoEvento = CodigoEvento.R1000;

        public ConsultarReciboR1000(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        internal EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte)
        {
            var webServiceUrl = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // For type 1 and number "12345678" the path suffix is "1/12345678"; the byte prints as
            // decimal digits.
            var apiUrl = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}");
            var transmissao = new Transmissao();
            var respostaXml = transmissao.Transmitir(_certificado, webServiceUrl, apiUrl);
            var retorno = new ProcessarRetornoConsulta(respostaXml)
                .Processar(_idEvento, _codigoEvento);
            return retorno;
        }
    }
}
