/*
 * One product line for a freight quote. ID, quantity, dimensions, weight and total value must each
 * be positive to pass validation.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Entidades
{
    public class Produto
    {
        public int ID { get; set; }

        public decimal Altura { get; set; }

        public decimal Largura { get; set; }

        public decimal Comprimento { get; set; }

        public decimal Peso { get; set; }

        public decimal ValorTotal { get; set; }

        public decimal Quantidade { get; set; }
    }
}
