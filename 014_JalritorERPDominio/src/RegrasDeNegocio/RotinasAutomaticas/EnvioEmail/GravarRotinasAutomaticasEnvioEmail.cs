/*
 * Creates or updates a scheduled e-mail configuration and schedules its Hangfire job. Edit chooses
 * the path, and an edit loads the row again by Cod and fails if it is gone. The payload object is
 * serialized to JSON, the type and control code are copied, and the entity is validated, then
 * marked modified or added. Only when persisteEntidade is true is it saved and the job created
 * from HorarioEnvio.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Serialization.Json;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail
{
  #region
  public class GravarRotinasAutomaticasEnvioEmail
  {
    private DataBaseEntities _db;

    public GravarRotinasAutomaticasEnvioEmail(DataBaseEntities db = null)
    {
      if (db != null)
        _db = db;
      else
        _db = new DataBaseEntities();
    }

    public TAB_RotinasAutomaticasEnvioEmail Gravar(MV_EnvioEmail mv_envioEmail, bool persisteEntidade)
    {
      TAB_RotinasAutomaticasEnvioEmail tabRotinasAutomaticasEnvioEmail = new TAB_RotinasAutomaticasEnvioEmail();
      var tipoDeValidacao = TipoDeValidacao.Salvar;

      try
      {
        #region Atualização das propriedades
        if (mv_envioEmail.Edit)
        {
          tipoDeValidacao = TipoDeValidacao.Editar;

          tabRotinasAutomaticasEnvioEmail = _db.TAB_RotinasAutomaticasEnvioEmail.Find(mv_envioEmail.Cod);
          if (tabRotinasAutomaticasEnvioEmail == null)
            throw new RegraDeNegocioException("Configuração de envio de e-mail não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
        }

        // Any object is accepted here. TratarFalhaRotinasAutomaticas passes a list of e-mail data.
        tabRotinasAutomaticasEnvioEmail.JsonEmail = JsonHelper.SerializeObject(mv_envioEmail.JsonEmail);
        tabRotinasAutomaticasEnvioEmail.Tipo = mv_envioEmail.Tipo;
        tabRotinasAutomaticasEnvioEmail.CodigoControle = ConversorHelper.Int(mv_envioEmail.CodigoControle);

        #endregion

        tabRotinasAutomaticasEnvioEmail.Validar(tipoDeValidacao, _db);

        if (mv_envioEmail.Edit)
          _db.Entry(tabRotinasAutomaticasEnvioEmail).State = System.Data.Entity.EntityState.Modified;
        else
          _db.TAB_RotinasAutomaticasEnvioEmail.Add(tabRotinasAutomaticasEnvioEmail);

        if (persisteEntidade)
        {
          // Saving comes before the job is created, so the job receives the saved row's Cod.
          _db.SaveChanges();

          // Without a Hangfire user the row is already saved, and the warning only reports that
          // the job was not set up. The caller still receives it as an exception.
          if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
            new Jobs(_db).CreateJobRotinasAutomaticasEnvioEmail(tabRotinasAutomaticasEnvioEmail.Cod, mv_envioEmail.HorarioEnvio);
          else
            throw new RegraDeNegocioException("Configuração de envio de e-mail gravada/atualizada com sucesso, " +
                                              "porém houve falha ao gravar/atualizar a tarefa do hangfire! " +
                                              "Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
        }

        return tabRotinasAutomaticasEnvioEmail;
      }
      catch (RegraDeNegocioException ex)
      {
        // The warning is caught here too and thrown again as a new exception with the same
        // message, with the original as inner.
        throw new RegraDeNegocioException(ex.Message, ex);
      }
    }
  }
  #endregion
}
