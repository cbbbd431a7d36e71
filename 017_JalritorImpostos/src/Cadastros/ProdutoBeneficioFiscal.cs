/*
 * Pairs a benefit code with a state; it holds only data and does no validation.
 */
namespace Jalritor.Impostos.Cadastros
{
    public class ProdutoBeneficioFiscal
    {
        public ProdutoBeneficioFiscal() { }
        public string CodigoBeneficioFiscal { get; set; }
        public string Estado { get; set; }
    }
}
