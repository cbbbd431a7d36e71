// The one entry point that sends a message or manages a template through the provider of the given
// type.
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem
{
    /// <summary>
    /// Picks the provider class of the provider type (Zenvia and KingSMS for SMS, the WhatsApp
    /// Cloud API for WhatsApp) and hands each call on to it. A type with no provider class is
    /// refused.
    /// </summary>
    public class EnvioMensagem
    {
        private readonly Provedor _provedor;

        public EnvioMensagem(TipoProvedor tipoProvedor, Provedores.Entidades.ConfiguracoesEnvioMensagem config, DataBaseEntities db = null)
        {
            switch (tipoProvedor)
            {
                case TipoProvedor.Zenvia:
                    _provedor = new ProvedorZenvia(config);
                    break;
                case TipoProvedor.KingSMS:
                    _provedor = new ProvedorKingSms(config);
                    break;
                case TipoProvedor.Whatsapp:
                    _provedor = new ProvedorWhatsapp(config, db);
                    break;
                default:
                    throw new RegraDeNegocioException("Provedor de envio de mensagem não suportado: " + tipoProvedor + ".");
            }
        }

        public void EnviarMensagem(ParametrosEnvioMensagem envioMensagem) => _provedor.EnviarMensagem(envioMensagem);

        public MV_RetornoCriacaoTemplate CriarTemplate(MV_CriarEditarTemplate parametros) => _provedor.CriarTemplate(parametros);

        public MV_RetornoCriacaoTemplate EditarTemplate(MV_CriarEditarTemplate parametros) => _provedor.EditarTemplate(parametros);

        public void ExcluirTemplate(MV_ExcluirTemplate parametros) => _provedor.ExcluirTemplate(parametros);
    }
}
