/*
 * Chooses how project hours are counted: not at all, budgeted or executed. Implicit values run 0
 * to 2, so the default value is NaoContabilizar.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public enum TipoContabilizacaoHorasProjeto
    {
        [Description("Não Contabilizar")]
        NaoContabilizar,

        [Description("Horas Orçadas")]
        HorasOrcadas,

        [Description("Horas Executadas")]
        HorasExecutadas
    }
}
