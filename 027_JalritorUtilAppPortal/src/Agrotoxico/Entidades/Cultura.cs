/*
 * Holds a crop with its numeric code, its description and its integration entries; the list stays
 * null until a caller assigns one.
 */
using System.Collections.Generic;
namespace Jalritor.Util.AppPortal.Agrotoxico.Entidades
{
  public class Cultura
  {
    public int Cod { get; set; }
    public string Descricao { get; set; }
    public List<CulturaIntegracao> CulturaIntegracoes { get; set; }
  }
}
