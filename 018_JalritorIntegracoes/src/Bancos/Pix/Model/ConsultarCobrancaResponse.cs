/*
 * Shapes of the JSON exchanged for Pix charges: Cobranca is the body sent to create a charge,
 * CobrancaResponse is the reply the create call reads, and ConsultarCobrancaResponse is the reply
 * the lookup reads. Property names are lower-case, so the serialized keys are exactly these names.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Pix.Model
{
    /// <summary>
    /// The lookup reads endToEndId from the first entry. Inside the Jalritor.Integracoes.Bancos.Pix
    /// namespace the name Pix resolves to the service class, not this one, because types of the
    /// enclosing namespace win over using imports.
    /// </summary>
    public class Pix
    {
        public string endToEndId { get; set; }
        public string tx_id { get; set; }
    }

    public class Calendario
    {
        public string criacao { get; set; }
        /// <summary>
        /// Sent as the configured duration times 60 and read back into TempoValidadePix.
        /// </summary>
        public int expiracao { get; set; }
    }

    class Cobranca
    {
        public string chave { get; set; }
        public string txid { get; set; }
        public Calendario calendario { get; set; }
        public Devedor devedor { get; set; }
        public Valor valor { get; set; }
        public string solicitacaopagador { get; set; }
        public List<Info_adicionais> info_adicionais { get; set; }
        public string status { get; set; }
    }
    class CobrancaResponse
    {
        public Calendario calendario { get; set; }
        public string status { get; set; }
        public string txid { get; set; }
        public int revisao { get; set; }
        public string location { get; set; }
        public Devedor devedor { get; set; }
        public Valor valor { get; set; }
        public string chave_pix { get; set; }
        public string chave { get; set; }
        public string solicitacaopagador { get; set; }
        /// <summary>
        /// Three fields can carry the payment code; which one is read depends on the bank and, for
        /// BCODOBRASIL, on the API version.
        /// </summary>
        public string textoImagemQRcode { get; set; }
        public string pixCopiaECola { get; set; }
        public string brcode { get; set; }
        public Info_adicionais info_adicionais { get;set; }
    }

    public class ConsultarCobrancaResponse
    {
        public Calendario calendario { get; set; }
        public string status { get; set; }
        public string txid { get; set; }
        public int revisao { get; set; }
        public string location { get; set; }
        public Devedor devedor { get; set; }
        public Valor valor { get; set; }
        public string chave_pix { get; set; }
        public string chave { get; set; }
        public string solicitacaopagador { get; set; }
        public Info_adicionais info_adicionais { get; set; }
        public List<Pix> pix { get; set; }
    }

    public class Devedor
    {
        public string cpf { get; set; }
        public string cnpj { get; set; }
        public string nome { get; set; }
    }

    public class Info_adicionais
    {
        public string nome { get; set; }
        public string valor { get; set; }
    }


    public class Valor
    {
        /// <summary>
        /// Sent as text with two decimals and a dot, for example "1234.50".
        /// </summary>
        public string original { get; set; }
        public int modalidadeAlteracao { get; set; }
    }
}
