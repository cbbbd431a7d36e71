/*
 * Holds what a message provider needs to start: a configurator code (0 by default) and optional
 * WhatsApp and SMS parameters. ProvedorWhatsapp fills ConfigWhatsapp from the code when it is
 * null.
 */
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades
{
    public class ConfiguracoesEnvioMensagem
    {
        public ConfiguracoesEnvioMensagem(int codConfiguradorProvedores = 0)
        {
            CodConfiguradorProvedores = codConfiguradorProvedores;
        }

        public int CodConfiguradorProvedores { get; set; }

        public ParametrosWhatsapp ConfigWhatsapp { get; set; }
        public Configuracao ConfigSMS { get; set; }
    }
}
