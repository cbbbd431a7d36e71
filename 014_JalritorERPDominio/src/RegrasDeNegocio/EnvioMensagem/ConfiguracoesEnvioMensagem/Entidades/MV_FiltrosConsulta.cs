/*
 * Carries the filter for configuration queries: an optional message content type, set through the
 * constructor and changeable later.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades
{
    public class MV_FiltrosConsulta
    {
        public MV_FiltrosConsulta(TipoConteudoMensagem? tipoConteudoMensagem)
        {
            TipoConteudoMensagem = tipoConteudoMensagem;
        }

        public TipoConteudoMensagem? TipoConteudoMensagem { get; set; }
    }
}
