/*
 * Status of an import licence during processing, numbered 1 to 14. It runs from awaiting analysis,
 * through analysis and requirements, to refusal, approval, shipment authorisation, expiry,
 * clearance or cancellation.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoSituacaoLicencaImportacao
    {
        [Description("Para Análise")]
        ParaAnalise = 1,
        [Description("Em Análise")]
        EmAnalise = 2,
        [Description("Em Exigência")]
        EmExigencia = 3,
        [Description("Indeferida")]
        Indeferida = 4,
        /// <summary>
        /// Approval comes in several forms, judicial or not and linked to a DI or reserved, and
        /// each form has its own value from 5 to 10.
        /// </summary>
        [Description("Deferida")]
        Deferida = 5,
        [Description("Deferida Judicialmente")]
        DeferidaJudicialmente = 6,
        [Description("Deferida Vinculada a DI")]
        DeferidaVinculadaDI = 7,
        [Description("Deferida Judicialmente Vinculada a DI")]
        DeferidaJudicialmenteVinculadaDI = 8,
        [Description("Deferida Reservada")]
        DeferidaReservada = 9,
        [Description("Deferida Judicialmente Reservada")]
        DeferidaJudicialmenteReservada = 10,
        [Description("Embarque Autorizado")]
        EmbarqueAutorizado = 11,
        [Description("Vencida")]
        Vencida = 12,
        [Description("Desembaraçada")]
        Desembaracada = 13,
        [Description("Cancelada")]
        Cancelada = 14
    }
}
