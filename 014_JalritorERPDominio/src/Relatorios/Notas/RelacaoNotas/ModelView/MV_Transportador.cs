using System;
namespace Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas.ModelView
{
  /// <summary>
  /// Classe ModelView que tera as informaçoes do tipo Transportador
  /// </summary>
  [Serializable]
  public class MV_Transportador
  {
    /// <summary>
    /// Per-carrier summary row. ValorFrete is stored here, not computed from Quantidade.
    /// </summary>
    public int CodTransportadores
    {
      get;
      set;
    }
    public string DescricaoTransportador
    {
      get;
      set;
    }
    public decimal Quantidade 
    {
      get; 
      set; 
    } 
    public decimal ValorFrete
    {
      get;
      set;
    }
  }
}
