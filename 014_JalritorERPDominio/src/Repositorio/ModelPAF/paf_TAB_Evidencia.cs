/*
 * Stores one evidence entry that ties a Hash string to a row named by Tabela and the string
 * CodChave, with creation and change times and a TipoRegistro label.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
  public class paf_TAB_Evidencia
  {
   public int Cod { get; set; }
   public System.DateTime DataAlteracao { get; set; }
   public System.DateTime DataCriacao { get; set; }
   public string Hash { get; set; }
   public string CodChave { get; set; }
   public string Tabela { get; set; }
   public string TipoRegistro { get; set; }
   public paf_TAB_Evidencia()
   { 
   }
  }
}
