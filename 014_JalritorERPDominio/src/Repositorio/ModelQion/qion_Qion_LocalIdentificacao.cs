/*
 * Holds one identification document of a location, pointing to the location through IdLocal and to
 * the document type through IdTipoIdentificacao, both plain strings.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_LocalIdentificacao
  {
   public qion_Qion_LocalIdentificacao()
   { 
   }
   public String IdLocalIdentificacao { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public String IdTipoIdentificacao { get; set; }
   public String IdLocal { get; set; }
   public String DocumentoIdentificacao { get; set; }
   /// <summary>
   /// DataExpedicao and DataVencimento are both optional and unchecked, so an expiry earlier than
   /// the issue date is accepted.
   /// </summary>
   public Nullable<DateTime> DataExpedicao { get; set; }
   public Nullable<DateTime> DataVencimento { get; set; }
   public String CodigoERP { get; set; }
  }
}
