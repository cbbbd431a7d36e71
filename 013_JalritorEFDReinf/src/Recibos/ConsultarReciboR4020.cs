/*
 * Looks up the R4020 receipt for one legal-entity beneficiary of an establishment in a period. The
 * constructor copies the certificate, environment and event id, and Consultar sends a six-part
 * path and parses the XML reply.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Xml;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR4020
    {
        private System.Security.Cryptography.X509Certificates.X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        CodigoEvento _codigoEvento = CodigoEvento.R4020;

        /// <summary>
        /// The values are copied at construction, so the event id must already be set on the
        /// service object.
        /// </summary>
        public ConsultarReciboR4020(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string periodoApuracao, byte tipoInscricaoEstabelecimento,string numeroInscricaoEstabelecimento , string cnpjBeneficiario)
        {
            var url = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // Same order as the R4010 query, but it ends with the CNPJ: 1, "123", P, 1, "456", N
            // give "1/123/P/1/456/N".
            var api = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}/{periodoApuracao}/{tipoInscricaoEstabelecimento}/{numeroInscricaoEstabelecimento}/{cnpjBeneficiario}");

            Transmissao transmissao = new Transmissao();
            XmlDocument retorno = transmissao.Transmitir(_certificado, url, api);

            ProcessarRetornoConsulta processarRetorno = new ProcessarRetornoConsulta(retorno);
            // Returns null when no returned event has the stored id.
            return processarRetorno.Processar(_idEvento, _codigoEvento);
        }
    }
}
