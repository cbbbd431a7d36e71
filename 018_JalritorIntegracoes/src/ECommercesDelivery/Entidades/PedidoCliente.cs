/*
 * Customer of an order with an id, contact data and a tax id; the constructor creates an empty
 * address, so Endereco is never null on a new instance.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoCliente
    {
        public PedidoCliente()
        {
            Endereco = new PedidoClienteEndereco();
        }

        public int Cod { get; set; }
        public string Nome { get; set; }
        public string Telefone { get; set; }
        public string Email { get; set; }
        public string CPFCNPJ { get; set; }
        public PedidoClienteEndereco Endereco { get; set; }
    }
}
