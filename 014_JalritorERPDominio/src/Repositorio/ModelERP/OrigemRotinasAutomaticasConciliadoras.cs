/*
 * Tells whether an automatic reconciliation routine works from invoices (1) or from financial
 * records (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum OrigemRotinasAutomaticasConciliadoras
    {
        [Description("Nota")]
        Nota = 1,

        [Description("Financeiro")]
        Financeiro = 2,
    }
}
