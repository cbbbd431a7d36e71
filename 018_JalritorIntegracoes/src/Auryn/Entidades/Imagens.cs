/*
 * One print line item: product code, Tamanho, quantity, decimal price, an optional border flag,
 * and paper type and subtype; the constructor creates all three nested objects.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Imagens
    {
        public Imagens()
        {
            tamanho = new Tamanho();
            tipoPapel = new TipoPapel();
            subtipoPapel = new SubtipoPapel();
        }
        public int CodProdutos { get; set; }
        public Tamanho tamanho { get; set; }
        public int quantidade { get; set; }
        public decimal valor { get; set; }
        /// <summary>
        /// Nullable, so null leaves the border unstated, distinct from false.
        /// </summary>
        public bool? temBorda { get; set; }
        public TipoPapel tipoPapel { get; set; }
        public SubtipoPapel subtipoPapel { get; set; }
    }
}
