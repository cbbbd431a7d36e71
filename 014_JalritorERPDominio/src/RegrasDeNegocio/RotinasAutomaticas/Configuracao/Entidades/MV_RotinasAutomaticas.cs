/*
 * Model for the automatic-routines configuration. Edit, not Cod, tells GravarRotinasAutomaticas
 * whether to update or insert.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Configuracao.Entidades
{
  #region
  public class MV_RotinasAutomaticas
  {
    public int Cod { get; set; }
    public int CodTokenAPI { get; set; }
    public string UrlComunicacao { get; set; }
    public bool Edit { get; set; }

    public MV_RotinasAutomaticas()
    {
    }
  }
  #endregion
}
