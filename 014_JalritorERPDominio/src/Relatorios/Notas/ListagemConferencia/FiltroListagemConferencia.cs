/*
 * Holds the report's filter values: which CodNotas, the ModoImpressao, and whether ImpressaoPDV
 * applies.
 */
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Notas.ListagemConferencia
{
  public class FiltroListagemConferencia
  {
    public int CodNotas { get; set; }
    public ModoImpressao ModoImpressao { get; set; }
    public bool ImpressaoPDV { get; set; }
  }
}
