/*
 * Holds only data: a price, a percentage, a ModalidadeCalculoPrecoPauta mode and an expenses flag.
 */
namespace Jalritor.Impostos.Cadastros
{
    public class PrecoPauta
    {
        public decimal Preco { get; set; }
        public decimal Percentual { get; set; }
        public ModalidadeCalculoPrecoPauta ModalidadeCalculo { get; set; }
        public bool SomarDespesasValorVenda { get; set; }
    }
}
