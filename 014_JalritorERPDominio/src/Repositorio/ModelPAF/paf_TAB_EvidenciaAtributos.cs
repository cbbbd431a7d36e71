/*
 * Names a single Atributo under Schemas, Tabela and TipoRegistro, so covering several columns of
 * one table takes one object per column.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
  public class paf_TAB_EvidenciaAtributos
  {
   public paf_TAB_EvidenciaAtributos()
   { 
   }
   public int Cod { get; set; }
   public string TipoRegistro { get; set; }
   public string Schemas { get; set; }
   public string Tabela { get; set; }
   public string Atributo { get; set; }
  }
}
