using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.Entidades
{
    /// <summary>
    /// A sales order as the mobile app reads it, with its items and payments (0 where the order
    /// leaves a code empty). ValorFlex is worked out after reading, from the items' flex prices.
    /// </summary>
    public class Pedido
    {
        public int Cod { get; set; }
        public long Numero { get; set; }
        public int CodBancos { get; set; }
        public int CodClientes { get; set; }
        public int CodClientesVisitas { get; set; }
        public int CodCondicoes { get; set; }
        public int CodEmpresas { get; set; }
        public int CodFormaPagamento { get; set; }
        public int CodFuncionarios { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public int CodPedidosStatus { get; set; }
        public int CodTransportador { get; set; }
        public DateTime Data { get; set; }
        public DateTime? Vencimento { get; set; }
        public decimal ValorDesconto { get; set; }
        public decimal ValorFrete { get; set; }
        public decimal DescontoPercentual { get; set; }
        public decimal? Desconto { get; set; }
        public decimal ValorFlex { get; set; }
        public string Observacoes { get; set; }
        public IEnumerable<PedidoItem> Itens { get; set; }
        public IEnumerable<Pagamento> Pagamentos { get; set; }
    }

    /// <summary>
    /// An order's item; the discounts and the net unit price are worked out with the order's flex.
    /// </summary>
    public class PedidoItem
    {
        public int Cod { get; set; }
        public int CodPedidos { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public double Quantidade { get; set; }
        public decimal ValorUnidade { get; set; }
        public decimal ValorTabela { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal PercentualDesconto { get; set; }
        public decimal DescontoUnitario { get; set; }
        public int CodCultura { get; set; }
        public int CodReceitaDiagnostico { get; set; }
        public decimal PrecoTabelaFlex { get; set; }
        public decimal ValorUnitarioComDesconto { get; set; }
        public decimal Descontos { get; set; }
        public decimal DescontoPercentual { get; set; }
    }

    /// <summary>
    /// One of an order's payments (bank slip, cheque or other kind, by Tipo).
    /// </summary>
    public class Pagamento
    {
        public int Cod { get; set; }
        public int CodMobile { get; set; }
        public int CodPedido { get; set; }
        public int CodBanco { get; set; }
        public int CodUsuario { get; set; }
        public DateTime Data { get; set; }
        public int Tipo { get; set; }
        public decimal Valor { get; set; }
        public string BoletoCarteira { get; set; }
        public byte? BoletoEmissor { get; set; }
        public decimal? BoletoJuros { get; set; }
        public decimal? BoletoMulta { get; set; }
        public byte? BoletoProtesto { get; set; }
        public byte? BoletoRegistro { get; set; }
        public decimal? BoletoTaxa { get; set; }
        public string ChequeBanco { get; set; }
        public string ChequeNumero { get; set; }
        public string ChequeTitular { get; set; }
        public int TipoCheque { get; set; }
    }
}
