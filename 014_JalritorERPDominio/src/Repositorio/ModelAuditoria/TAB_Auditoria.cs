/*
 * Holds one audit entry as plain settable properties, and the empty constructor leaves every field
 * for the caller to fill; nothing here validates or stamps a value.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAuditoria
{
  public class TAB_Auditoria
  {
   public int Cod { get; set; }
   public string Acao { get; set; }
   public string Texto { get; set; }
   public string Objeto { get; set; }
   public string Chave { get; set; }
   public string Pagina { get; set; }
   /// <summary>
   /// CodUsuarios is a plain int and reads 0 when never set, while CodigoUsuarioPortal can stay
   /// null.
   /// </summary>
   public int CodUsuarios { get; set; }
   public Nullable<int> CodigoUsuarioPortal { get; set; }
   public System.DateTime Data { get; set; }
   public string IP { get; set; }
   public TAB_Auditoria()
   { 
   }
  }
}
