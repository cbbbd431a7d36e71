/*
 * Input for an SPC credit lookup: credentials, consumer document, person and company product
 * codes, and environment.
 */
namespace Jalritor.Integracoes.RestricoesCredito.SPC.Entidades
{
    public class FiltrosSPC
    {
        public string Login { get; set; }
        public string Senha { get; set; }
        public string CPFCNPJ { get; set; }
        public int CodigoProdutoPF { get; set; }
        public int CodigoProdutoPJ { get; set; }
        public byte TipoAmbiente { get; set; }

        /// <summary>
        /// The person type comes from the character count. An 11-character document gives 1, and a
        /// 14-character one gives 2. A null CPFCNPJ throws when ToString is called.
        /// </summary>
        internal int TipoPessoa => CPFCNPJ.ToString().Length > 11 ? 2 : 1;
    }
}
