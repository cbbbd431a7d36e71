/*
 * Request to create or edit a scheduled e-mail entry. GravarRotinasAutomaticasEnvioEmail
 * serializes JsonEmail, and HorarioEnvio feeds only the Hangfire job, not the stored row.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail.Entidades
{
  #region
  public class MV_EnvioEmail
  {
    public int Cod { get; set; }
    public Object JsonEmail { get; set; }
    public TipoRotinasAutomaticasEnvioEmail Tipo { get; set; }
    public int? CodigoControle { get; set; }
    public string HorarioEnvio { get; set; }
    public bool Edit { get; set; }

    public MV_EnvioEmail()
    {
    }
  }
  #endregion
}
