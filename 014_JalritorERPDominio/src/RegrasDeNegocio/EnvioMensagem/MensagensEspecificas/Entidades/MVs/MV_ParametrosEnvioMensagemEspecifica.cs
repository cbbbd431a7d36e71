/*
 * Pairs the message-sending parameters with the provider configuration, so
 * RetornaParametrosEnvioMensagem can return both in one object.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Mensagens.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.MVs
{
  public class MV_ParametrosEnvioMensagemEspecifica
  {
    public ParametrosEnvioMensagem ParametrosEnvioMensagem { get; set; }
    public MV_ConfiguracaoEnvioMensagemProvedores EnvioMensagem { get; set; }
  }
}
