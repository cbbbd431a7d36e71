/*
 * Names the message folders: inbox (1), sent (2), and trash (3).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoCaixaMensagem
    {
        [Description("Caixa de Entrada")]
        CaixaEntrada = 1,
        [Description("Enviados")]
        Enviados = 2,
        [Description("Lixeira")]
        Lixeira = 3
    }
}
