namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de Tipos de Pedido dos Adiantamentos
    /// </summary>
    public enum AdiantamentosTipoPedido
    {
        /// <summary>
        /// Venda is 1 and Compra is 2.
        /// </summary>
        Venda = 1,
        Compra = 2,
    }
}
