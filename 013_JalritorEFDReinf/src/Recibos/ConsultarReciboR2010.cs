/*
 * Queries the receipt of an R2010 event. Settings are copied from the service once, and each
 * Consultar call builds the URL, transmits it with the certificate and parses the XML reply.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR2010
    {
        private X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        private CodigoEvento _codigoEvento = CodigoEvento.R2010;

        public ConsultarReciboR2010(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string periodoApuracao, byte tipoInscricaoEstabelecimento, string numeroInscricaoEstabelecimento, string cnpjPrestador)
        {
            var webServiceUrl = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // The six values are joined with slashes in this fixed order, and an empty string
            // leaves an empty segment: with an empty periodoApuracao the path reads
            // "1/123//1/456/789".
            var apiUrl = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}/{periodoApuracao}/{tipoInscricaoEstabelecimento}/{numeroInscricaoEstabelecimento}/{cnpjPrestador}");
            var transmissao = new Transmissao();
            var respostaXml = transmissao.Transmitir(_certificado, webServiceUrl, apiUrl);
            return new ProcessarRetornoConsulta(respostaXml).Processar(_idEvento, _codigoEvento);
        }
    }
}
