/*
 * Dimensions, weight and declared value of one package; each must be positive in package mode.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Entidades
{
    public class Pacote
    {
        public decimal Altura { get; set; }

        public decimal Largura { get; set; }

        public decimal Comprimento { get; set; }

        public decimal Peso { get; set; }

        public decimal ValorTotalProdutos { get; set; }
    }
}
