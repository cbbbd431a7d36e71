/*
 * Lists how often a contract is readjusted, from none (1) through weekly, monthly, quarterly and
 * half-yearly to yearly (6). The default 0 matches no member.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    public enum PeriodicidadeReajuste
    {
        [Description("Sem Reajuste")]
        SemReajuste = 1,
        [Description("Semanal")]
        Semanal = 2,
        [Description("Mensal")]
        Mensal = 3,
        [Description("Trimestral")]
        Trimestral = 4,
        [Description("Semestral")]
        Semestral = 5,
        [Description("Anual")]
        Anual = 6

    }

}
