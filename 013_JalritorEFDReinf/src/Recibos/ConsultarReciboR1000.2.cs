/*
 * Looks up the R1000 receipt for a taxpayer. The constructor copies the certificate, environment
 * and event id from the service object, and Consultar builds the query path, sends it, and hands
 * the XML reply to ProcessarRetornoConsulta.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using System.Xml;

namespace Jalritor.EFDReinf.Recibos
{
    public class ConsultarReciboR1000
    {
        private System.Security.Cryptography.X509Certificates.X509Certificate2 _certificado;
        private byte _ambiente;
        private string _idEvento;
        CodigoEvento _codigoEvento = CodigoEvento.R1000;

        /// <summary>
        /// The values are copied here, so reassigning the service object's properties later does
        /// not affect this instance.
        /// </summary>
        public ConsultarReciboR1000(EventosRecibosServico servico)
        {
            _certificado = servico.certificado;
            _ambiente = servico.ambiente;
            _idEvento = servico.IDEvento;
        }

        public EventosRecibosRetorno Consultar(byte tipoInscricaoContribuinte, string numeroInscricaoContribuinte)
        {
            var url = WebServiceURL.RetornaBaseURLAssincrono(_ambiente);
            // The key is the type, then the number: type 1 and number "12345678" give
            // "1/12345678".
            var api = WebServiceURL.RetornaApiURLConsultaReciboAssincrono(_codigoEvento, $"{tipoInscricaoContribuinte}/{numeroInscricaoContribuinte}");

            Transmissao transmissao = new Transmissao();
            XmlDocument retorno = transmissao.Transmitir(_certificado, url, api);

            ProcessarRetornoConsulta processarRetorno = new ProcessarRetornoConsulta(retorno);
            // For R1000 the result may carry only DataInicioR1000, and it is null when nothing in
            // the reply matches.
            return processarRetorno.Processar(_idEvento, _codigoEvento);
        }
    }
}
