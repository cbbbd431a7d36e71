/*
 * Looks up the R2098 receipt for a taxpayer and period. The constructor copies the certificate,
 * environment and event id, and Consultar builds the path, sends it with a new Transmissao, and
 * parses the XML reply.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Xml;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR2098
    {
        private System.Security.Cryptography.X509Certificates.X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        CodigoEvento _codigoEvento = CodigoEvento.R2098;

        /// <summary>
        /// The values are copied, so reassigning the service object's properties afterwards does
        /// not affect this instance.
        /// </summary>
        public ConsultarReciboR2098(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string periodoApuracao)
        {
            var url = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // The key order is type, number, period: type 1, number "12345678" and period P give
            // "1/12345678/P".
            var api = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}/{periodoApuracao}");

            Transmissao transmissao = new Transmissao();
            XmlDocument retorno = transmissao.Transmitir(_certificado, url, api);

            ProcessarRetornoConsulta processarRetorno = new ProcessarRetornoConsulta(retorno);
            // Returns null when no event in the reply carries the stored id.
            return processarRetorno.Processar(_idEvento, _codigoEvento);
        }
    }
}
