/*
 * Approval modes for purchase orders: off, by value range alone, or by product group and cost
 * center together with value range.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Controle de Aprovação de Ordens de Compra
    /// </summary>
    public enum ControleAprovacaoAlcadasOrdemCompra
    {
        [Description("Não Utilizar")]
        NaoUtilizar = 1,
        [Description("Utilizar por Faixa de Valor")]
        UtilizarPorFaixaValor = 2,
        [Description("Utilizar por Grupo de Produtos/Centros de Custo/Faixa de Valor")]
        UtilizarPorGrupoProdutosCentrosCustoFaixaValor = 3
    }
}
