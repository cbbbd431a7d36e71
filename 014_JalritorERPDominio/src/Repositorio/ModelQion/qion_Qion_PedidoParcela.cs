/*
 * Holds one payment installment of an order: value, due days, due date and position. String ids
 * tie it to the order, the item, the product group, the payment condition and the charge type.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_PedidoParcela
  {
   public qion_Qion_PedidoParcela()
   { 
   }
   public String CodigoERP { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<Decimal> Valor { get; set; }
   public Nullable<Int32> DiasVencimentoParcela { get; set; }
   public Nullable<Int32> Ordem { get; set; }
   /// <summary>
   /// Unlike the sibling classes, DataHoraAtualizacaoQion, DataVencimento and IdnGravadoErp are not
   /// nullable, so an unset object reports DateTime.MinValue and 0 instead of null.
   /// </summary>
   public DateTime DataHoraAtualizacaoQion { get; set; }
   public DateTime DataVencimento { get; set; }
   public Int32 IdnGravadoErp { get; set; }
   public String IdCondicaoPagamento { get; set; }
   public String IdGrupoProduto { get; set; }
   public String IdPedido { get; set; }
   public String IdPedidoParcela { get; set; }
   public String IdPedidoProduto { get; set; }
   public String IdTipoCobranca { get; set; }
  }
}
