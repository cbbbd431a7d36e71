/*
 * Lists the placeholders for sent messages. Besides the label-only Tags entry it has one token,
 * [cli_Descricao], which is the same token TagsAlertaFinanceiro uses for the customer name.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;

    public enum TagsEnvioMensagens
    {
        [Description("Tags")]
        Tags = 0,
        [TagMensagem("[cli_Descricao]")]
        [Description("Nome Cliente")]
        NomeCliente = 1
    }
}
