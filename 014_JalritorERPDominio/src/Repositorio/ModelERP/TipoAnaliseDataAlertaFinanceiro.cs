/*
 * Chooses which date a financial alert compares against: the due date, the scheduled date, or the
 * issue date.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAnaliseDataAlertaFinanceiro
    {
        [Description("Data Vencimento")]
        DataVencimento = 1,
        [Description("Data Programação")]
        DataProgramacao = 2,
        [Description("Data Emissão")]
        DataEmissao = 3,
    }
}
