/*
 * Records one logged change to a DAV line item: when it happened, which DAV and product, the money
 * figures, and the kind of change as text.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
  public class paf_TAB_DavLogs
  {
   public paf_TAB_DavLogs()
   { 
   }
   public int Cod { get; set; }
   public System.DateTime DataHora { get; set; }
   public int CodDAV { get; set; }
   public TipoDAV TipoDAV { get; set; }
   public int CodProdutos { get; set; }
   public string Descricao { get; set; }
   public decimal Quantidade { get; set; }
   public decimal ValorUnitario { get; set; }
   public decimal ValorDesconto { get; set; }
   public decimal ValorAcrescimo { get; set; }
   /// <summary>
   /// ValorTotal is stored, not derived: setting Quantidade 2, ValorUnitario 10 and ValorDesconto 1
   /// leaves it at 0 until it is assigned.
   /// </summary>
   public decimal ValorTotal { get; set; }
   public string TipoAlteracao { get; set; }
  }
}
