/*
 * Carries one row per CodPedidosItens with its company, product, client, quantity, issue date and
 * a Tipo string.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class VIEW_EstoqueDisponivelSaldoPedidos
    {
        public int CodPedidosItens { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int CodClientes { get; set; }
        public decimal Quantidade { get; set; }
        public System.DateTime DataEmissao { get; set; }
        /// <summary>
        /// Free text; no values for it are fixed in this class.
        /// </summary>
        public string Tipo { get; set; }
    }
}
