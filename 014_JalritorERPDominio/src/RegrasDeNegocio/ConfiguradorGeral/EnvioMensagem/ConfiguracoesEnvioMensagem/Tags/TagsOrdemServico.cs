/*
 * Lists the placeholders for service-order messages. Each member pairs a Description label with a
 * TagMensagem token, and every token after member 0 starts with [os_. Values are explicit from 0,
 * the default member with an empty token, to 10.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags
{
    public enum TagsOrdemServico
    {
        [Description("Tags Ordem de Serviço")]
        [TagMensagem("")]
        TagsOrdemServico = 0,

        [Description("Empresa")]
        [TagMensagem("[os_Empresa]")]
        Empresa = 1,

        [Description("Numero")]
        [TagMensagem("[os_Numero]")]
        Numero = 2,

        [Description("Numero Controle")]
        [TagMensagem("[os_NumeroControle]")]
        NumeroControle = 3,

        /// <summary>
        /// Tokens can chain prefixes, as os_cli_Descricao does here and os_fn_Descricao does for
        /// Vendedor, so a new tag must follow the same bracketed form.
        /// </summary>
        [Description("Descrição Cliente")]
        [TagMensagem("[os_cli_Descricao]")]
        DescricaoCliente = 4,

        [Description("Data Abertura")]
        [TagMensagem("[os_DataAbertura]")]
        DataAbertura = 5,

        [Description("Data Previsão")]
        [TagMensagem("[os_DataPrevisao]")]
        DataPrevisao = 6,

        [Description("Vendedor")]
        [TagMensagem("[os_fn_Descricao]")]
        Vendedor = 7,

        [Description("Valor Total")]
        [TagMensagem("[os_ValorTotal]")]
        ValorTotal = 8,

        [Description("Veículo")]
        [TagMensagem("[os_Veiculo]")]
        Veiculo = 9,

        [Description("Objeto")]
        [TagMensagem("[os_Objeto]")]
        Objeto = 10
    }


}
