/*
 * Vehicle species (passenger, cargo, mixed, racing, traction or special), numbered 1 to 6 with
 * Descriptions for display.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum EspecieVeiculoDetalhes
    {
        [Description("Passageiro")]
        Passageiro = 1,

        [Description("Carga")]
        Carga = 2,

        [Description("Misto")]
        Misto = 3,

        [Description("Corrida")]
        Corrida = 4,

        [Description("Tração")]
        Tracao = 5,

        [Description("Especial")]
        Especial = 6
    }
}
