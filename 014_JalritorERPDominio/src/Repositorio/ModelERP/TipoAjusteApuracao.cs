/*
 * Types an adjustment in a tax assessment: other debits, credit reversals, other credits and debit
 * reversals (1 to 4), plus an amount to be paid (5).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAjusteApuracao
    {
        [Description("Outros Débitos")]
        OutrosDebitos = 1,
        [Description("Estorno Créditos")]
        EstornoCreditos = 2,
        [Description("Outros Créditos")]
        OutrosCreditos = 3,
        [Description("Estorno Débitos")]
        EstornoDebitos = 4,
        [Description("Lançamento a Recolher")]
        LancamentoRecolher = 5
    }
}
