using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Opções para Gerar Nota Fiscal na Expedição.
    /// </summary>
    public enum EmpresaNotaFiscalExpedicao
    {
        /// <summary>
        /// Faturar o pedido com a mesma empresa da Expedição.
        /// </summary>
        [Description("Faturar com empresa da Expedição")]
        EmpresaExpedicao = 0,
        /// <summary>
        /// Bills with the order's company even when it differs from the expedition's company.
        /// </summary>
        [Description("Realizar faturamento dos documentos com a empresa do pedido")]
        EmpresaPedido = 1,
        /// <summary>
        /// Blocks billing when the document's company differs from the expedition's company.
        /// </summary>
        [Description("Bloquear faturamento de documentos com a empresa diferente da expedição")]
        FaturarApenasPedidosEmpresaExpedicao = 2
    }
}
