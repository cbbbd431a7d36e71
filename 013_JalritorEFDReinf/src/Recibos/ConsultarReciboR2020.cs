/*
 * Queries the receipt of an R2020 event by calling the web service with the certificate and
 * returning ProcessarRetornoConsulta's result for the stored event id and code R2020.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR2020
    {
        private X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        private CodigoEvento _codigoEvento = CodigoEvento.R2020;

        /// <summary>
        /// Values are copied once here, so reassigning them on servico afterwards does not affect
        /// this instance; a null servico throws NullReferenceException.
        /// </summary>
        public ConsultarReciboR2020(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string periodoApuracao, string numeroInscricaoEstabelecimento, byte tipoInscricaoTomador, string numeroInscricaoTomador)
        {
            var webServiceUrl = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // Unlike R2010, the establishment number has no type segment before it, and the
            // taker's type and number end the path.
            var apiUrl = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}/{periodoApuracao}/{numeroInscricaoEstabelecimento}/{tipoInscricaoTomador}/{numeroInscricaoTomador}");
            var transmissao = new Transmissao();
            var respostaXml = transmissao.Transmitir(_certificado, webServiceUrl, apiUrl);
            return new ProcessarRetornoConsulta(respostaXml).Processar(_idEvento, _codigoEvento);
        }
    }
}
