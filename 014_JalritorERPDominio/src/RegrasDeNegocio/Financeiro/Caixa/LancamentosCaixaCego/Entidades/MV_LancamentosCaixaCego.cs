/*
 * Carries the input for one caixa cego entry: keys for the cash closing, user, bank and company,
 * plus one amount per payment type. Each of these is copied one to one onto the stored record when
 * saving.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Caixa.LancamentosCaixaCego.Entidades
{
    public class MV_LancamentosCaixaCego
    {
        public int Cod { get; set; }
        public int CodUsuarios { get; set; }
        public int CodFinanceiroBancosCaixaFechamento { get; set; }
        public int CodBancos { get; set; }
        public int CodEmpresas { get; set; }
        public decimal ValorDinheiro { get; set; }
        public decimal ValorCheque { get; set; }
        public decimal ValorCartaoCredito { get; set; }
        public decimal ValorCartaoDebito { get; set; }
        public decimal ValorBoleto { get; set; }
        public decimal ValorAPrazo { get; set; }
        public decimal ValorPix { get; set; }
    }
}
