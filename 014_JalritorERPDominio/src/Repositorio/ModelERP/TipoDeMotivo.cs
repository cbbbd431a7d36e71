/*
 * Tells what a reason record applies to: contracts, contract cancellation or readjustment,
 * pre-sale, invoice or CT-e/MDF-e cancellation, CRM tasks, or stock adjustment.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoDeMotivo
    {
        [Description("Contrato")]
        Contrato = 1,
        /// <summary>
        /// This member is declared before CancelamentoPreVenda but is numbered 3, while
        /// CancelamentoPreVenda is 2. Comparisons and casts go by the number, not by the order
        /// here.
        /// </summary>
        [Description("Cancelamento Contrato")]
        CancelamentoContrato = 3,
        [Description("Cancelamento Pré-Venda")]
        CancelamentoPreVenda = 2,
        [Description("Reajuste de Contrato")]
        ReajusteContrato = 4,
        [Description("Cancelamento Nota Fiscal")]
        CancelamentoNotaFiscal = 5,
        [Description("Cancelamento CT-e/MDF-e")]
        CancelamentoCTeMDFe = 6,
        [Description("Tarefas CRM")]
        TarefasCRM = 7,
        [Description("Acerto de Estoque")]
        AcertoEstoque = 8
    }
}
