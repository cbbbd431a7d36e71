/*
 * Looks up the R2099 receipt for a taxpayer and period. The constructor takes the certificate,
 * environment and event id from the service, and Consultar sends the built path and parses the XML
 * reply.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Xml;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR2099
    {
        private System.Security.Cryptography.X509Certificates.X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        CodigoEvento _codigoEvento = CodigoEvento.R2099;

        /// <summary>
        /// Copies the values once, so later changes to the service object's properties are not seen
        /// here.
        /// </summary>
        public ConsultarReciboR2099(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string periodoApuracao)
        {
            var url = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // Same key shape as the R2098 query: type 1, number "12345678" and period P give
            // "1/12345678/P".
            var api = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}/{periodoApuracao}");

            Transmissao transmissao = new Transmissao();
            XmlDocument retorno = transmissao.Transmitir(_certificado, url, api);

            ProcessarRetornoConsulta processarRetorno = new ProcessarRetornoConsulta(retorno);
            // The result is null unless an event in the reply has an id equal to _idEvento.
            return processarRetorno.Processar(_idEvento, _codigoEvento);
        }
    }
}
