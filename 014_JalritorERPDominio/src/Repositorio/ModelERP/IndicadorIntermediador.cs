/*
 * Flags whether an operation had no intermediary (0, the default) or went through a third-party
 * site or platform (1).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum IndicadorIntermediador
    {
        [Description("Operação sem intermediador")]
        OperacaoSemIntermediador = 0,

        [Description("Operação em site ou plataforma de terceiros")]
        OperacaoSitePlataformaTerceiros = 1,
    }
}
