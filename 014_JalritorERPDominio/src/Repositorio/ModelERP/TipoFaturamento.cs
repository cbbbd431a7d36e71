/*
 * Billing periods from monthly to yearly, numbered 1 to 4 as the period grows longer; 0 names no
 * member.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoFaturamento
    {
        [Description("Mensal")]
        Mensal = 1,
        [Description("Trimestral")]
        Trimestral = 2,
        [Description("Semestral")]
        Semestral = 3,
        [Description("Anual")]
        Anual = 4,
    }
}
