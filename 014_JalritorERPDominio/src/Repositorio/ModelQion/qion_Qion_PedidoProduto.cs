/*
 * Holds one item line of an order: product, quantity, prices, freight, discount and surcharge,
 * notes and status. It also keeps string ids for packaging, price table, payment condition, order,
 * order type, item status and billing branch, plus Lote and CodigoERP.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_PedidoProduto
  {
   public qion_Qion_PedidoProduto()
   { 
   }
   public String IdPedidoProduto { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public String IdProduto { get; set; }
   /// <summary>
   /// Quantity and prices are independent nullable decimals, so no line total is held or computed;
   /// a caller multiplying Quantidade 3 by PrecoVenda 20 must handle either one being null.
   /// </summary>
   public Nullable<Decimal> Quantidade { get; set; }
   public Nullable<Decimal> ValorFrete { get; set; }
   public Nullable<Decimal> ValorDesconto { get; set; }
   public Nullable<Decimal> PercentualDesconto { get; set; }
   public Nullable<Decimal> ValorAcrescimo { get; set; }
   public Nullable<Decimal> PercentualAcrescimo { get; set; }
   /// <summary>
   /// Four prices sit side by side, PrecoCusto, PrecoOriginal, PrecoVenda and PrecoFlex, with no
   /// rule between them. Whether the flex price was used is stored separately in IdnUtilizouFlex
   /// and not inferred from the prices.
   /// </summary>
   public Nullable<Decimal> PrecoCusto { get; set; }
   public Nullable<Decimal> PrecoOriginal { get; set; }
   public Nullable<Decimal> PrecoVenda { get; set; }
   public Nullable<Decimal> PrecoFlex { get; set; }
   public String Observacao { get; set; }
   public String ObservacaoExpedicao { get; set; }
   public String ObservacaoSituacao { get; set; }
   public Nullable<DateTime> DataSituacao { get; set; }
   public Nullable<Int32> IdnUtilizouFlex { get; set; }
   public String IdEmbalagemComercializada { get; set; }
   public String IdTabelaPreco { get; set; }
   public String IdCondicaoPagamento { get; set; }
   public String IdPedido { get; set; }
   public String IdTipoPedido { get; set; }
   public String IdTipoSitPedidoProduto { get; set; }
   public String IdLocalFilialFaturamento { get; set; }
   public Nullable<Int32> Ordem { get; set; }
   public String CodigoERP { get; set; }
   public String IdCultura { get; set; }
   public String IdOcorrenciaDegenerativa { get; set; }
   public String Lote { get; set; }
  }
}
