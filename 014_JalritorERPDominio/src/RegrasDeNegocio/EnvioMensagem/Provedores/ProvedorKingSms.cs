/*
 * SMS provider that sends EnviarMensagem through a KingSMS client built from config.ConfigSMS. All
 * other operations keep the base behaviour.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.KingSMS;
using Jalritor.Integracoes.Mensagens.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores
{
    using ConfiguracoesEnvioMensagem = Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades.ConfiguracoesEnvioMensagem;
    public class ProvedorKingSms : Provedor
    {
        private readonly KingSMS _kingsms;

        /// <summary>
        /// The base constructor runs with db null, so a new DataBaseEntities is created.
        /// </summary>
        public ProvedorKingSms(ConfiguracoesEnvioMensagem config)
        {
            _kingsms = new KingSMS(config.ConfigSMS);
        }

        /// <summary>
        /// The override does not call the base method, so no history row is written through
        /// GravarMensagem.
        /// </summary>
        public override void EnviarMensagem(ParametrosEnvioMensagem envioMensagem)
        {
            _kingsms.EnviarSMS(envioMensagem);
        }
    }
}
