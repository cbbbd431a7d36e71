/*
 * Names the document a message is about: packing list, invoice, pre-sale, order, service order, or
 * visits, numbered 1 to 6.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoConteudoMensagem
    {
        [Description("Romaneio")]
        Romaneio = 1,
        [Description("Nota")]
        Nota = 2,
        [Description("Pré-Venda")]
        PreVenda = 3,
        [Description("Pedido")]
        Pedido = 4,
        [Description("Ordem de Serviço")]
        OrdemServico = 5,
        [Description("Visitas")]
        Visitas = 6
    }
}
