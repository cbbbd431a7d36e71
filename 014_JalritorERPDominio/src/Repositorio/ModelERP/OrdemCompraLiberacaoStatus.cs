/*
 * Records the release decision on a purchase order: awaiting, approved or not approved, numbered 1
 * to 3.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum OrdemCompraLiberacaoStatus
    {
        [Description("Aguardando")]
        Aguardando = 1,
        [Description("Aprovado")]
        Aprovado = 2,
        [Description("Não Aprovado")]
        NaoAprovado = 3
    }
}
