/*
 * One per-product row of the ICMS ST statement, holding the sums of credit, debit and difference
 * over that product's movement rows.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST.ModelView
{
    public class MV_DemonstrativoApuracaoIcmsSTProduto
    {
        public int CodProdutos { get; set; }
        public string Produtos { get; set; }
        public decimal ValorCredito { get; set; }
        public decimal ValorDebito { get; set; }
        public decimal ValorDiferenca { get; set; }
    }
}
