/*
 * Queries the receipt of an R2050 event using a four-segment path: contributor type and number,
 * then the period, then the establishment number.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR2050
    {
        private X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        private CodigoEvento _codigoEvento = CodigoEvento.R2050;

        public ConsultarReciboR2050(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string periodoApuracao, string numeroInscricaoEstabelecimento)
        {
            var webServiceUrl = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // With type 1 and number "123", the path begins "1/123/" and continues with the period
            // and the establishment number.
            var apiUrl = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}/{periodoApuracao}/{numeroInscricaoEstabelecimento}");
            var transmissao = new Transmissao();
            var respostaXml = transmissao.Transmitir(_certificado, webServiceUrl, apiUrl);
            // A new Transmissao is created on every call and nothing is cached, so repeated calls
            // query the service again.
            return new ProcessarRetornoConsulta(respostaXml).Processar(_idEvento, _codigoEvento);
        }
    }
}
