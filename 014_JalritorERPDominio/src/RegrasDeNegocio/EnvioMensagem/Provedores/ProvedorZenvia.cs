/*
 * SMS provider that sends EnviarMensagem through a Zenvia client built from config.ConfigSMS. All
 * other operations keep the base behaviour.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.Zenvia;
using Jalritor.Integracoes.Mensagens.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores
{
    using ConfiguracoesEnvioMensagem = Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades.ConfiguracoesEnvioMensagem;
    public class ProvedorZenvia : Provedor
    {
        private readonly Zenvia _zenvia;

        /// <summary>
        /// The implicit base call passes no context, so the base class creates its own
        /// DataBaseEntities.
        /// </summary>
        public ProvedorZenvia(ConfiguracoesEnvioMensagem config)
        {
            _zenvia = new Zenvia(config.ConfigSMS);
        }

        /// <summary>
        /// The base method is not called, so GravarMensagem records no history for these sends.
        /// </summary>
        public override void EnviarMensagem(ParametrosEnvioMensagem envioMensagem)
        {
            _zenvia.EnviarSMS(envioMensagem);
        }
    }
}
