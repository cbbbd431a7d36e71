/*
 * Queries the receipt of an R2055 event, which takes the most parameters of these queries. The
 * contributor, establishment and producer are each given as a type and a number, plus the period.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR2055
    {
        private X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        private CodigoEvento _codigoEvento = CodigoEvento.R2055;

        public ConsultarReciboR2055(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte, string periodoApuracao, byte tipoInscricaoEstabelecimento, string numeroInscricaoEstabelecimento, byte tipoInscricaoProdutor, string numeroInscricaoProdutor)
        {
            var webServiceUrl = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // The seven segments follow this order, and each byte type prints as decimal digits.
            // No value is escaped, so a slash inside a number adds an extra segment.
            var apiUrl = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}/{periodoApuracao}/{tipoInscricaoEstabelecimento}/{numeroInscricaoEstabelecimento}/{tipoInscricaoProdutor}/{numeroInscricaoProdutor}");
            var transmissao = new Transmissao();
            var respostaXml = transmissao.Transmitir(_certificado, webServiceUrl, apiUrl);
            // The reply is parsed with the event id and the code R2055 held by this instance.
            return new ProcessarRetornoConsulta(respostaXml).Processar(_idEvento, _codigoEvento);
        }
    }
}
