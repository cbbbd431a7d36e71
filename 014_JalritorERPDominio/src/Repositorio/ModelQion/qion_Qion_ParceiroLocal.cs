/*
 * Pairs a partner id with a location id under its own IdParceiroLocal key, beside the shared ERP
 * and Qion update timestamps and CodigoERP; it carries no other data.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_ParceiroLocal
  {
   public qion_Qion_ParceiroLocal()
   { 
   }
   public String IdParceiroLocal { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public String IdLocal { get; set; }
   public String IdParceiro { get; set; }
   public String CodigoERP { get; set; }
  }
}
