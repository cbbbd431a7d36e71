/*
 * Label layouts, mainly setting how many labels are printed: one per note, per note volume, per
 * ordered product quantity, or per service order.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoLayout
    {
        [Description("Produto/Estoque")]
        Produto_Estoque = 1,
        [Description("Uma Etiqueta por Nota")]
        Por_Nota = 2,
        [Description("Uma Etiqueta por Volume da Nota")]
        Por_Volume_Nota = 3,
        [Description("Nota/Produto")]
        Por_Nota_Produto = 4,
        /// <summary>
        /// Value 5 is skipped; members keep their stored numbers.
        /// </summary>
        [Description("Uma Etiqueta por Qtd. do Prod. do Pedido")]
        Por_Quantidade_Produto_Pedido = 6,
        [Description("Uma Etiqueta por Ordem de Serviço")]
        Por_Ordem_Servico = 7,
        [Description("Lote de Semente")]
        Lote_Semente = 8
    }
}
