/*
 * Data shapes for delivery orders returned to the rest of the program. PedidoDeliveryRetorno wraps
 * a success flag, an error list and a list of PedidoDeliveryDados. Each order holds a client, its
 * items and its payment methods, and each item can carry optional extras. Constructors create the
 * child lists and the client up front, so callers can add to them or read them without null
 * checks; Erros is the one collection left null.
 */
using System;
using System.Collections.Generic;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoDeliveryFormaPagamentoRetorno
    {
        public TipoPagamentoDelivery TipoPagamento { get; set; }
        public string Descricao { get; set; }
        public bool PagamentoOnlineAprovado { get; set; }
    }

    public class PedidoDeliveryItensOpcionalRetorno
    {
        public int IdItem { get; set; }
        public int CodProduto { get; set; }
        public string CodProdutoOpcionalIntegracao { get; set; }
        public int TipoOpcional { get; set; }
        public string Descricao { get; set; }
        public decimal ValorUnitario { get; set; }
        public string Observacao { get; set; }
        public int QuantidadeLiquida { get; set; }
        public int QuantidadeMaxima { get; set; }
    }

    public class PedidoDeliveryItensRetorno
    {
        /// <summary>
        /// Starts with an empty ListaOpcionais, so an item with no extras has an empty list rather
        /// than null.
        /// </summary>
        public PedidoDeliveryItensRetorno()
        {
            ListaOpcionais = new List<PedidoDeliveryItensOpcionalRetorno>();
        }

        /// <summary>
        /// IdItem is a string here, while the optional extra's IdItem is an int.
        /// </summary>
        public string IdItem { get; set; }
        public int CodPedido { get; set; }
        public int CodProduto { get; set; }
        public int CodProdutoIntegracao { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// The item quantity is decimal, unlike the int quantities on
        /// PedidoDeliveryItensOpcionalRetorno.
        /// </summary>
        public decimal QuantidadeLiquida { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal DescontoUnitario { get; set; }
        public decimal ValorTotalDesconto { get; set; }
        public decimal ValorTotalItem { get; set; }
        public decimal ValorTotalAdicionais { get; set; }
        public string Observacao { get; set; }
        public List<PedidoDeliveryItensOpcionalRetorno> ListaOpcionais { get; set; }
        public string UrlCompleta { get; set; }
    }

    public class EventosPollingRetorno
    {
        public string IdEvento { get; set; }
        /// <summary>
        /// A 64-bit reference, matching IdReferenciaPedido on PedidoDeliveryDados.
        /// </summary>
        public Int64 IdReferenciaEvento { get; set; }
        public string StatusDescricao { get; set; }
        public DateTime DataCriacao { get; set; }
        public string OrigemCancelamento { get; set; }
    }

    public class PedidoDeliveryRetorno
    {
        /// <summary>
        /// Only ListaPedidos is created here; Erros stays null until something assigns it, so
        /// readers must check it before iterating.
        /// </summary>
        public PedidoDeliveryRetorno()
        {
            ListaPedidos = new List<PedidoDeliveryDados>();
        }

        public bool Sucesso { get; set; }
        /// <summary>
        /// Errors are stored as plain objects, so each entry's shape is whatever the producer put
        /// in.
        /// </summary>
        public List<Object> Erros { get; set; }
        public List<PedidoDeliveryDados> ListaPedidos { get; set; }
    }

    public class PedidoDeliveryDados
    {
        /// <summary>
        /// Cliente and both lists are created at construction, so an order never starts with a null
        /// client or a null item or payment list.
        /// </summary>
        public PedidoDeliveryDados()
        {
            Cliente = new PedidoDeliveryClienteRetorno();
            ListaItens = new List<PedidoDeliveryItensRetorno>();
            ListaTipoPagamento = new List<PedidoDeliveryFormaPagamentoRetorno>();
        }

        public string IdEvento { get; set; }
        public int CodPedido { get; set; }
        public Int64 IdReferenciaPedido { get; set; }
        public int Status { get; set; }
        public string StatusDescricao { get; set; }
        public PedidoDeliveryClienteRetorno Cliente { get; set; }
        public DateTime DataCompra { get; set; }
        /// <summary>
        /// Typed as DateTime, like DataCompra, not as a formatted string.
        /// </summary>
        public DateTime DataCompraFormatado { get; set; }
        public decimal QuantidadeItens { get; set; }
        public decimal TotalItens { get; set; }
        public decimal TotalDesconto { get; set; }
        public decimal TotalPedido { get; set; }
        public List<PedidoDeliveryFormaPagamentoRetorno> ListaTipoPagamento { get; set; }
        public bool RetirarBalcao { get; set; }
        public bool LevarMaquinaCartao { get; set; }
        public decimal TaxaEntrega { get; set; }
        public decimal Troco { get; set; }
        /// <summary>
        /// The coupon discount is kept as two separate amounts, one for the items and one for the
        /// delivery fee.
        /// </summary>
        public decimal DescontoCupom_Itens { get; set; }
        public decimal DescontoCupom_TaxaEntrega { get; set; }
        public int CodBandeiraCartao { get; set; }
        public string BandeiraCartaoDescricao { get; set; }
        public TipoBandeiraCartao TipoBandeiraCartao { get; set; }

        public List<PedidoDeliveryItensRetorno> ListaItens { get; set; }
    }
}
