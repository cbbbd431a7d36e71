/*
 * Handles a failed automatic routine in a fixed order. It writes a log entry, then, unless told to
 * stay silent, queues a warning e-mail, sends an instant message to one user and sends an SMS.
 * Each channel runs only when its flag and its recipient are set. The e-mail goes through
 * GravarRotinasAutomaticasEnvioEmail, so it becomes a stored entry with a Hangfire job rather than
 * a message sent at once. A business-rule exception from any step ends the handling without an
 * error and skips the steps after it.
 */
using Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using static Jalritor.Integracoes.MensagemInstantanea.Enumerados;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util;
using Evvavex.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas
{
  #region
  public class TratarFalhaRotinasAutomaticas
  {
    /// <summary>
    /// Every helper created below shares this context, so the log, the e-mail entry and the instant
    /// message all use the same one.
    /// </summary>
    private DataBaseEntities _db;

    public TratarFalhaRotinasAutomaticas(DataBaseEntities db = null)
    {
      if (db != null)
        _db = db;
      else
        _db = new DataBaseEntities();
    }

    /// <summary>
    /// Método que faz o aviso/log da falha de execução das rotinas automáticas.
    /// </summary>
    /// <param name="mvAvisoFalha"></param>
    public void TratarFalha(MV_AvisoFalha mvAvisoFalha)
    {
      // The log is saved at once, before any flag is read, so even silent failures are recorded.
      // The closing catch swallows only business-rule exceptions, and other exceptions still reach
      // the caller.
      try
      {
        //Gravar log
        new GravarRotinasAutomaticasLog(_db).Gravar(
          new MV_RotinasAutomaticasLog()
          {
            Rotina = mvAvisoFalha.RotinaRotinasAutomaticasLog,
            Data = DateTime.Now,
            Descricao = mvAvisoFalha.ErroFalhaExecucaoRotinasAutomaticas
          }, true);

        // Se não for para enviar e-mail de aviso de falha pare aqui
        if (mvAvisoFalha.NaoEnviarAvisoFalha == true)
          return;

        // Gravar envio de email de falha
        if (mvAvisoFalha.EnviarEmailFalha == true && !string.IsNullOrEmpty(mvAvisoFalha.EmailFalha))
        {
          // Reached only when EnviarEmailFalha is set and EmailFalha is not empty. The one-item
          // list, marked as not yet sent, becomes the JSON payload of the scheduled entry.
          List<MV_DadosJsonEmail> mvDadosJsonEmail = new List<MV_DadosJsonEmail>();
          mvDadosJsonEmail.Add(new MV_DadosJsonEmail
          {
            AssuntoEmail = mvAvisoFalha.AssuntoAvisoFalha,
            EmailDestinatario = mvAvisoFalha.EmailFalha,
            TextoEmail = mvAvisoFalha.ErroFalhaExecucaoRotinasAutomaticas,
            CodEmpresas = mvAvisoFalha.CodEmpresa,
            Origem = Email.Email.OrigemConfiguracao.EmailRotinasAutomaticas,
            Enviado = false
          });

          // Edit false always inserts, and saving here also schedules the job for one minute from
          // now, as an hour-and-minute string in the 12-hour format chosen here. Without a
          // Hangfire user the warning exception is swallowed, so the message and SMS steps do not
          // run.
          new GravarRotinasAutomaticasEnvioEmail(_db).Gravar(
            new MV_EnvioEmail()
            {
              JsonEmail = mvDadosJsonEmail,
              Tipo = TipoRotinasAutomaticasEnvioEmail.AvisoFalhaExecucaoRotinaAutomatica,
              HorarioEnvio = FormatHelper.Hora(DateTime.Now.AddMinutes(1), FormatHelper.FormatHoraMinuto.hhmm_12hrs),
              Edit = false
            }, true);
        }

        // Grava mensagem instantânea
        if (mvAvisoFalha.EnviarMensagemFalha == true)
        {
          // A zero or negative user code skips the instant message. The sender is the context's
          // session user.
          if (mvAvisoFalha.CodUsuariosMensagemFalha > 0)
          {
            List<int> usuarios = new List<int>();
            usuarios.Add(mvAvisoFalha.CodUsuariosMensagemFalha);

            new EnviarMensagem(_db).Enviar(_db.SessionUser.Cod, mvAvisoFalha.AssuntoAvisoFalha, mvAvisoFalha.ErroFalhaExecucaoRotinasAutomaticas, 
              usuarios, new List<string>(), true, false, false);
          }

          // The SMS runs under the same EnviarMensagemFalha flag and needs only a phone number
          // that is not blank.
          if (!String.IsNullOrWhiteSpace(mvAvisoFalha.Telefone))
          {
            Util.TipoProvedor tipoProvedor = mvAvisoFalha.TipoProvedor;
            ConfiguracoesEnvioMensagem configProvedor = new ConfiguracoesEnvioMensagem(0);
            configProvedor.ConfigSMS = new global::Jalritor.Integracoes.MensagemInstantanea.Entidades.Configuracao
            {
              // The domain's enums are turned into the integration library's enums through their
              // ids, so both sets must keep matching ids.
              Ambiente = EnumHelper.RetornaEnum<global::Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeAmbiente>(EnumHelper.RetornaIdDoEnumerado(mvAvisoFalha.TipoAmbienteProvedor)),
              EnviarSMSLongo = mvAvisoFalha.HabilitarEnvioSMSLongo,
              Provedor = EnumHelper.RetornaEnum<global::Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeProvedor>(EnumHelper.RetornaIdDoEnumerado(tipoProvedor)),
              Senha = mvAvisoFalha.Senha,
              Token = mvAvisoFalha.Token,
              Usuario = mvAvisoFalha.Usuario
            };

            // The SMS body is the shortened error text, not the full one.
            new EnvioMensagem.EnvioMensagem(tipoProvedor, configProvedor).EnviarMensagem(new ParametrosEnvioMensagem
            {
              ConteudoMensagem = mvAvisoFalha.ErroFalhaExecucaoRotinasAutomaticasLimitado,
              TelefoneDestinatario = mvAvisoFalha.Telefone
            });
          }
        }
      }
      catch (RegraDeNegocioException)
      {
      }
    }
  }
  #endregion
}
