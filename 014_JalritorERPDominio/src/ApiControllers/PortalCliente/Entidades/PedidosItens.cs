/*
 * One order line as shown on the portal. It carries the order and its date, the product with
 * packaging, treatment and sieve, the ordered, delivered and remaining quantities, unit and total
 * values, and status.
 */
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class PedidosItens
    {
        public int CodPedido { get; set; }
        public DateTime DataLancamento { get; set; }
        public string Empresa { get; set; }
        public decimal Entregue { get; set; }
        public string NomeProduto { get; set; }
        public string NumeroPedido { get; set; }
        public string Embalagem { get; set; }
        public string Tratamento { get; set; }
        public string Peneira { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Saldo { get; set; }
        public string StatusDescricao { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorTotal { get; set; }
        /// <summary>
        /// Nullable links to a parent kit product and a pre-sale item; either can stay null.
        /// </summary>
        public int? CodProdutoKitPai { get; set; }
        /// <summary>
        /// A byte here, while Produtos uses byte?, so mapping between them needs a default for
        /// null.
        /// </summary>
        public byte ControlaGrade { get; set; }
        public int CodProduto { get; set; }
        public int? CodPrevendaItem { get; set; }
    }
}
