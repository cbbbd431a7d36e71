/*
 * Buyer data read by RetornaPedido from the pessoa endpoint; tipo selects whether cpfCnpj fills
 * CPF or CNPJ, and every Contato is joined into the phone.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    class Customer
    {
        public CustomerInfo data { get; set; }
    }

    class CustomerInfo
    {
        public CustomerInfo()
        {
            // Starts empty, so the Count check in RetornaPedido works when no contacts are set.
            PessoaContato = new List<Telefone>();
        }

        public int tipo { get; set; }
        public string nome { get; set; }
        public string cpfCnpj { get; set; }
        public string email { get; set; }
        public List<Telefone> PessoaContato { get; set; }
    }

    class Telefone
    {
        public int Tipo { get; set; }
        public string Contato { get; set; }
    }
}
