/*
 * Payload of the e-mail routine, holding the send time as text.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades
{
    public class MV_EnvioEmail
    {
        public int CodRotinasAutomaticasEnvioEmail { get; set; }
        public string HorarioEnvioEmail { get; set; }
    }
}
