/*
 * Pairs a list of card reconciliation grid rows with one totals object; both start null until
 * assigned.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Entidades
{
  public class ConciliacaoCartoes
  {
    
    public List<ConciliacaoCartoesGrid> ConciliacaoCartoesGrid { get; set; }
    public ConciliacaoCartoesGridTotais Total { get; set; }

  }
}
