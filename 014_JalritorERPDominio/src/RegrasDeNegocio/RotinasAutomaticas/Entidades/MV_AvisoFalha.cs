/*
 * Input for TratarFalhaRotinasAutomaticas: the error text and subject, the flags that choose which
 * channels to use, the recipients, the company and the SMS provider settings.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades
{
  #region
  public class MV_AvisoFalha
  {
    public string ErroFalhaExecucaoRotinasAutomaticas { get; set; }
    public string AssuntoAvisoFalha { get; set; }
    public string EmailFalha { get; set; }
    public int CodUsuariosMensagemFalha { get; set; }
    /// <summary>
    /// When true, TratarFalha writes the log and does nothing else.
    /// </summary>
    public bool NaoEnviarAvisoFalha { get; set; }
    public bool EnviarEmailFalha { get; set; }
    public bool EnviarMensagemFalha { get; set; }
    public int CodEmpresa { get; set; }
    public RotinaRotinasAutomaticas RotinaRotinasAutomaticasLog { get; set; }
    // Envio SMS
    public string Telefone { get; set; }
    public Util.TipoProvedor TipoProvedor { get; set; }
    public TipoAmbienteProvedor TipoAmbienteProvedor { get; set; }
    public bool HabilitarEnvioSMSLongo { get; set; }
    public string Senha { get; set; }
    public string Token { get; set; }
    public string Usuario { get; set; }
    /// <summary>
    /// Used as the SMS body. The full error text goes to the log, the e-mail and the instant
    /// message.
    /// </summary>
    public string ErroFalhaExecucaoRotinasAutomaticasLimitado { get; set; }

    public MV_AvisoFalha()
    {
    }
  }
  #endregion
}
