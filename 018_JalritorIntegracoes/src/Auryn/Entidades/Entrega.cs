/*
 * Delivery type, a decimal fee starting at zero, and an Endereco left null until assigned.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Entrega
    {
        public string TipoEntrega { get; set; }
        public decimal ValorEntrega { get; set; } = 0;
        public Endereco ListaEndereco { get; set; }
    }
}
