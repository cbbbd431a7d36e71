/*
 * Order in a platform-neutral shape: header totals, delivery and scheduling flags, card brand,
 * customer, items, payment forms and discounts. The constructor creates the customer and the three
 * lists, so a new order holds none of them as null and a mapper can append to them directly.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class Pedido
    {
        public Pedido()
        {
            Cliente = new PedidoCliente();
            Itens = new List<PedidoItens>();
            FormasPagamento = new List<PedidoFormaPagamento>();
            Descontos = new List<PedidoDescontos>();
        }
        public string IdEvento { get; set; }
        public string CodPedidoIntegracao { get; set; }
        public string NumeroPedido { get; set; }
        /// <summary>
        /// Numeric status code, with its text kept separately in StatusDescricao.
        /// </summary>
        public int Status { get; set; }
        public string StatusDescricao { get; set; }
        /// <summary>
        /// Non-nullable, so an order whose purchase time is never filled in keeps
        /// DateTime.MinValue.
        /// </summary>
        public DateTime DataCompra { get; set; }
        public DateTime DataCompraFormatado { get; set; }
        public decimal QuantidadeItens { get; set; }
        public decimal TotalItens { get; set; }
        public decimal TotalPedido { get; set; }
        public string FormaDeEnvio { get; set; }
        public bool RetirarBalcao { get; set; }
        public bool Agendamento { get; set; }
        public bool LevarMaquinaCartao { get; set; }
        public decimal TaxaEntrega { get; set; }
        public decimal Troco { get; set; }
        /// <summary>
        /// Numeric brand code paired with its description and TipoBandeiraCartao; the configuration
        /// holds separate nullable codes for online and offline payment.
        /// </summary>
        public int CodBandeiraCartao { get; set; }
        public string BandeiraCartaoDescricao { get; set; }
        public TipoBandeiraCartao TipoBandeiraCartao { get; set; }
        public bool AbertoLido { get; set; }
        /// <summary>
        /// Both ends of the schedule are non-nullable, so an order that is never given a schedule
        /// leaves them at DateTime.MinValue.
        /// </summary>
        public DateTime DataAgendamentoInicio { get; set; }
        public DateTime DataAgendamentoFim { get; set; }
        public string MesaConsumo { get; set; }
        public bool ExcluirEventoPedido { get; set; }
        public PedidoCliente Cliente { get; set; }
        public List<PedidoFormaPagamento> FormasPagamento { get; set; }
        public List<PedidoItens> Itens { get; set; }
        public List<PedidoDescontos> Descontos { get; set; }
    }
}
