/*
 * Holds one portal order row: company, customer code and name, order code and number, status text,
 * total value, and when it was entered.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    internal class Pedidos 
    {        
        public string Empresa { get; set; }

        public int CodCliente { get; set; }

        public string Cliente { get; set; }

        public int CodPedido { get; set; }

        public string NumeroPedido { get; set; }

        public string StatusDescricao { get; set; }

        public decimal ValorTotal { get; set; }

        public System.DateTime DataLancamento { get; set; }

        /// <summary>
        /// The time is kept as text, apart from the DateTime in DataLancamento.
        /// </summary>
        public string HoraLancamento { get; set; }

        public string Observacao { get; set; }
    }
}
