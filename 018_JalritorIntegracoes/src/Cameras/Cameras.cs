/*
 * Picks the camera integration by TipoIntegracaoCamera and returns its snapshot as bytes; only
 * Intelbras is handled.
 */
using Jalritor.Integracoes.Cameras.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Web;

namespace Jalritor.Integracoes.Cameras
{
    public sealed class Cameras
    {
        private readonly Configuracao _configuracao;
        public Cameras(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }

        public byte[] CapturarImagem()
        {
            switch (_configuracao.TipoIntegracaoCamera)
            {
                case TipoIntegracaoCamera.Intelbras:

                    return new Intelbras.Intelbras(_configuracao).CapturarImagem();

            }
            // Any other TipoIntegracaoCamera ends here with a business-rule exception rather than
            // null.
            throw new RegraDeNegocioException("Nenhuma câmera encontrada!");
        }
    }
}
