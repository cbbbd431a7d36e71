/*
 * Holds one future-delivery sale item row: company, customer, invoice, product and note, with
 * quantity, delivered amount, balance, unit price and total.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    internal class VendaEntregaFuturaPedidosItens
    {
        public string Empresa { get; set; }

        public int CodCliente { get; set; }

        public string Cliente { get; set; }

        public int CodNota { get; set; }

        public System.DateTime DataLancamento { get; set; }

        public string NumeroNota { get; set; }

        public string NomeProduto { get; set; }

        public string Observacao { get; set; }

        /// <summary>
        /// Quantidade, Entregue and Saldo are stored separately, and this class computes none of
        /// them from the others.
        /// </summary>
        public decimal Quantidade { get; set; }

        public decimal Entregue { get; set; }

        public decimal Saldo { get; set; }

        public decimal ValorUnitario { get; set; }

        public decimal ValorTotal { get; set; }
    }
}
