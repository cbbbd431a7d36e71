/*
 * Holds the header of one order: its numbers from several sources, its origin, notes, status,
 * dates and times, and totals with discount and surcharge. It also keeps string ids for the price
 * table, payment condition, charge type, billing, sales and pickup branches, partner, location and
 * users. Item lines, deliveries and installments refer back to it through a string IdPedido in
 * qion_Qion_PedidoProduto, qion_Qion_PedidoEntrega and qion_Qion_PedidoParcela. No total here is
 * computed from those objects.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_Pedido
  {
   public qion_Qion_Pedido()
   { 
   }
   public String IdPedido { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public String NumeroPedido { get; set; }
   public String NumeroPedidoCliente { get; set; }
   public String NumeroPedidoERP { get; set; }
   public String SglOrigemPedido { get; set; }
   /// <summary>
   /// HoraPedido, HoraTransmissao and HoraFinalizado are strings kept apart from the DateTime
   /// values DataPedido, DataTransmissao and DataFinalizado, so joining a date with its time is
   /// left to the caller.
   /// </summary>
   public String HoraPedido { get; set; }
   public String HoraTransmissao { get; set; }
   public String HoraFinalizado { get; set; }
   public String ObservacaoPedido { get; set; }
   public String ObservacaoNotaFiscal { get; set; }
   public String ObservacaoCondicao { get; set; }
   public String ObservacaoSituacao { get; set; }
   public String ObservacaoExpedicao { get; set; }
   public String ObservacaoEntrega { get; set; }
   public String SglOpcaoCobranca { get; set; }
   public Nullable<DateTime> DataSituacao { get; set; }
   public Nullable<DateTime> DataFaturamento { get; set; }
   public Nullable<DateTime> DataAtualizacao { get; set; }
   public Nullable<DateTime> DataTransmissao { get; set; }
   public Nullable<DateTime> DataPedido { get; set; }
   public Nullable<DateTime> DataVencimento { get; set; }
   public Nullable<DateTime> DataFinalizado { get; set; }
   public Nullable<Decimal> QuantidadeTotal { get; set; }
   public Nullable<Decimal> ValorTotal { get; set; }
   /// <summary>
   /// Discount and surcharge each come as both a value and a percentage, and neither is derived
   /// from the other: a ValorTotal of 100 with PercentualDesconto 10 does not set ValorDesconto to
   /// 10.
   /// </summary>
   public Nullable<Decimal> ValorDesconto { get; set; }
   public Nullable<Decimal> PercentualDesconto { get; set; }
   public Nullable<Decimal> ValorAcrescimo { get; set; }
   public Nullable<Decimal> PercentualAcrescimo { get; set; }
   public String IdLocalFilialFaturamento { get; set; }
   public String IdTabelaPreco { get; set; }
   public String IdCondicaoPagamento { get; set; }
   public String IdTipoCobranca { get; set; }
   public String IdTipoSituacaoPedido { get; set; }
   public String IdTipoPedido { get; set; }
   public String IdLocalFilialVenda { get; set; }
   public String IdLocalFilialRetirada { get; set; }
   /// <summary>
   /// IdLocal and IdParceiro sit beside IdQionLocal and IdQionParceiro as separate strings, and the
   /// class does not require either pair to be filled.
   /// </summary>
   public String IdLocal { get; set; }
   public String IdParceiro { get; set; }
   public String IdQionParceiro { get; set; }
   public String IdQionLocal { get; set; }
   public String IdUsuario { get; set; }
   public String IdUsuarioProfissional { get; set; }
   public String CodigoERP { get; set; }
   public String IdPedidoEntrega { get; set; }
   public Nullable<DateTime> DataCotacao { get; set; }
   public String IdIndexador { get; set; }
   public String IdSafra { get; set; }
   public Nullable<Decimal> PercRefugioAtendido { get; set; }
  }
}
