/*
 * Plain property bag for one fuel item. Percentages, starting value and billed quantity are
 * decimals, while codes, description and state abbreviation are an int and strings.
 */
using Jalritor.NF_e;

namespace Jalritor.NF_e.Entidade
{
    public class NFeCombustivel
    {
        public int Comb_CodigoANP { get; set; }
        public string Comb_DescricaoANP { get; set; }
        public decimal Comb_PercentualGasGLP { get; set; }
        public decimal Comb_PercentualGasNatNac { get; set; }
        public decimal Comb_PercentualGasNatImp { get; set; }
        public decimal Comb_ValorPartida { get; set; }
        public string Comb_CodigoRegistroCODIF { get; set; }
        public decimal Comb_QuantidadeFaturada { get; set; }
        public string Comb_SigraUFConsumo { get; set; }
    }
}
