/*
 * Selects the payment intermediary in use: none (0, the default) or one of three providers
 * numbered 1 to 3.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoDeIntermediadorPagamento
    {
        [Description("Não utiliza")]
        NaoUtiliza = 0,

        [Description("PulsarPay")]
        PulsarPay = 1,

        [Description("ModoBank")]
        ModoBank = 2,

        [Description("Finnet")]
        Finnet = 3
    }
}
