/*
 * Holds the base and withheld amounts for IR, aggregated retention, CSLL, Cofins and PIS for one
 * taxable event; every value starts at zero.
 */
using System.Diagnostics;

namespace Jalritor.EFDReinf.Entidade
{
    public class BeneficiarioPessoaJuridicaPagamentosFatoGeradorRetencoes
    {
        /// <summary>
        /// Hidden from the debugger's variable view so that only the ValorBaseRetencaoAgregada
        /// property shows; that property reads and writes this field with no other logic.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _valorBaseRetencaoAgregada = default(decimal);

        public decimal ValorBaseIR { get; set; }
        public decimal ValorIR { get; set; }
        public decimal ValorBaseRetencaoAgregada { get => _valorBaseRetencaoAgregada; set => _valorBaseRetencaoAgregada = value; }
        public decimal ValorRetencaoAgregada { get; set; }
        public decimal ValorBaseCSLL { get; set; }
        public decimal ValorCSLL { get; set; }
        public decimal ValorBaseCofins { get; set; }
        public decimal ValorCofins { get; set; }
        public decimal ValorBasePis { get; set; }
        public decimal ValorPis { get; set; }
    }
}
