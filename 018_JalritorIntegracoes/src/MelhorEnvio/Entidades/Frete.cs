/*
 * Input for a freight quote: postal codes, receipt and own-hand flags, and either one package or a
 * product list. The constructor makes both Pacote and Produtos non-null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.MelhorEnvio.Entidades
{
    public class Frete
    {
        public Frete()
        {
            this.Pacote = new Pacote();
            this.Produtos = new List<Produto>();
        }

        public string CEPOrigem { get; set; }

        public string CEPDestino { get; set; }

        public bool AvisoRecebimento { get; set; }

        public bool MaoPropria { get; set; }

        public Pacote Pacote { get; set; }

        public List<Produto> Produtos { get; set; }
    }
}
