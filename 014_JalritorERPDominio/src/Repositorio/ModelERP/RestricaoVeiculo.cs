/*
 * Lists the legal restriction on a vehicle: none (0, the default), fiduciary alienation, leasing,
 * retention of title, pledge, or other. Other is 9, so the values 5 to 8 match no member.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RestricaoVeiculo
    {
        [Description("Não há")]
        Naoha = 0,


        [Description("Alienação Fiduciária")]
        AlienacaoFiduciaria = 1,
        [Description("Arrendamento Mercantil")]
        ArrendamentoMercantil = 2,
        [Description("Reserva de Domínio")]
        ReservaDomínio = 3,
        [Description("Penhor de Veículos")]
        PenhorVeiculo = 4,
        [Description("Outras")]
        Outras = 9
    }
}
