/*
 * Kinds of e-mail sent by automatic routines: financial alerts, notices that a routine failed, and
 * general message delivery.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoRotinasAutomaticasEnvioEmail
    {
        [Description("Alerta Financeiro")]
        AlertaFinanceiro = 1,
        [Description("Aviso de Falha na Execução da Rotina Automática")]
        AvisoFalhaExecucaoRotinaAutomatica = 2,
        [Description("Envio de Mensagem")]
        EnvioMensagem = 3
    }
}
