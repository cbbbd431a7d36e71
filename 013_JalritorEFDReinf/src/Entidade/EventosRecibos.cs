/*
 * Describes which event receipt to look up: the event code, the id to match in the reply, and the
 * inscription, period and party keys that ConsultarRecibosReinf uses to build the query path.
 */
namespace Jalritor.EFDReinf.Entidade
{
    public class EventosRecibos
    {
        /// <summary>
        /// Holds the code without a letter prefix, such as "4010"; any other text matches no case
        /// in ConsultarRecibosReinf.
        /// </summary>
        public string evento { get; set; }
        public string ID { get; set; }
        public byte tipoInscricaoContribuinte { get; set; }
        public string numeroInscricaoContribuinte { get; set; }
        public string periodoApuracao { get; set; }
        public byte tipoInscricaoEstabelecimento { get; set; }
        public string numeroInscricaoEstabelecimento { get; set; }
        public string cnpjPrestador { get; set; }
        public byte tipoInscricaoTomador { get; set; }
        public string numeroInscricaoTomador { get; set; }
        public string numeroInscricaoProdutor { get; set; }
        public byte tipoInscricaoProdutor { get; set; }
        public string cpfBeneficiario { get; set; }
        public string cnpjBeneficiario { get; set; }
    }
}
