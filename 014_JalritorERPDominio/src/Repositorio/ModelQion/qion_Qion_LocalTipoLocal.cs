/*
 * Links one location (IdLocal) to one location type (IdTipoLocal) under its own IdLocalTipoLocal
 * key. A location can therefore hold several types, each link carrying its own IdnAtivo and
 * IdnPadrao values.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
  public class qion_Qion_LocalTipoLocal
  {
   public qion_Qion_LocalTipoLocal()
   { 
   }
   public String IdLocalTipoLocal { get; set; }
   public Nullable<Int32> IdnGravadoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoErp { get; set; }
   public Nullable<DateTime> DataHoraAtualizacaoQion { get; set; }
   public String IdLocal { get; set; }
   public String IdTipoLocal { get; set; }
   public Nullable<Int32> IdnAtivo { get; set; }
   public Nullable<Int32> IdnPadrao { get; set; }
   public String CodigoERP { get; set; }
  }
}
