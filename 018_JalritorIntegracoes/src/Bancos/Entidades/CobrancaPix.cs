/*
 * Holds a Pix charge's amount and payer data; TXID is internal, so only code in this assembly can
 * set it.
 */
using Jalritor.Util;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class CobrancaPix
    {
        public decimal Valor { get; set; }

        public string Cpf { get; set; }

        public string Cnpj { get; set; }

        public string Nome { get; set; }

        internal string TXID { get; set; }

        public StatusPix status { get; set; }
    }
}
