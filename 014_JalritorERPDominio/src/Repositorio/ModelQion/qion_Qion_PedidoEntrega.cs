/*
 * Describes one delivery of an order. It is linked by string to the order (IdPedido) and to an
 * item (IdPedidoProduto), and holds the delivery and partner locations, dates, transport kind and
 * freight.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_PedidoEntrega
  {
   public qion_Qion_PedidoEntrega()
   { 
   }
   public String IdPedidoEntrega { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public String IdPedido { get; set; }
   public String IdPedidoProduto { get; set; }
   public String IdLocalEntrega { get; set; }
   public String IdParceiroEntrega { get; set; }
   public String IdParceiroOperaLogistico { get; set; }
   public Nullable<DateTime> DataEntrega { get; set; }
   public Nullable<DateTime> DataCarregamento { get; set; }
   public String SglTipoTransporte { get; set; }
   public Nullable<Int32> IdnEntregaFutura { get; set; }
   public Nullable<Decimal> ValorFrete { get; set; }
   public String Observacao { get; set; }
   /// <summary>
   /// Ordem is a nullable int, so a delivery may have no position, and nothing here stops two
   /// deliveries of one order from sharing an Ordem.
   /// </summary>
   public Nullable<Int32> Ordem { get; set; }
   public String CodigoERP { get; set; }
  }
}
