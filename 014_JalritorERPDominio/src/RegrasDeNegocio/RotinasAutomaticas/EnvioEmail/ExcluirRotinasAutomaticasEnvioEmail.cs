/*
 * Deletes a scheduled e-mail configuration and its Hangfire job. The row must exist and pass
 * delete validation. It is removed and saved first, and only after that, if the Hangfire user
 * exists, is the job with the same code removed. Without that user the job is left as it is and no
 * error is raised.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail
{
  #region
  public class ExcluirRotinasAutomaticasEnvioEmail
  {
    private DataBaseEntities _db;
    public ExcluirRotinasAutomaticasEnvioEmail(DataBaseEntities db = null)
    {
      if (db != null)
        _db = db;
      else
        _db = new DataBaseEntities();
    }

    public void Excluir(int codConfiguracao)
    {
      TAB_RotinasAutomaticasEnvioEmail tabRotinasAutomaticasEnvioEmail = _db.TAB_RotinasAutomaticasEnvioEmail.Find(codConfiguracao);
      if (tabRotinasAutomaticasEnvioEmail == null)
        throw new RegraDeNegocioException("Configuração de envio de e-mail não encontrada para ser excluída. Verifique!");

      tabRotinasAutomaticasEnvioEmail.Validar(TipoDeValidacao.Excluir, _db);
      
      _db.TAB_RotinasAutomaticasEnvioEmail.Remove(tabRotinasAutomaticasEnvioEmail);
      _db.SaveChanges();

      if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
        new Jobs(_db).RemoveJobRotinasAutomaticasEnvioEmail(codConfiguracao);
    }
  }
  #endregion
}
