/*
 * One member, implicitly 0, pairing a Description label with a bracketed placeholder token passed
 * to TagMensagem.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica
{
    public enum AssinaturaEletronicaTags
    {
        [Description("Link Solicitação de Assinatura Eletrônica")]
        [TagMensagem("[link_solicitacao_assinatura_eletronica]")] LinkSolicitacaoAssinaturaEletronica,
    }
}
