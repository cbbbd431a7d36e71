/*
 * Lists the placeholders for visit messages, pairing a Description label with a TagMensagem token.
 * Values are explicit, from 0, the default member with an empty token, to 5.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags
{
    public enum TagsVisita
    {
        [Description("Tags Visita")]
        [TagMensagem("")]
        TagsVisita = 0,

        [Description("Descrição Cliente")]
        [TagMensagem("[vs_cli_Descricao]")]
        DescricaoCliente = 1,

        [Description("Data Abertura")]
        [TagMensagem("[vs_DataAgendamento]")]
        DataAgendamento = 2,

        [Description("Data Visita")]
        [TagMensagem("[vs_DataVisita]")]
        DataVisita = 3,

        [Description("Funcionário")]
        [TagMensagem("[os_fn_Descricao]")]
        Funcionario = 4,

        /// <summary>
        /// Objetivo, value 5, is the highest; a member added after it without a value becomes 6.
        /// </summary>
        [Description("Objetivo")]
        [TagMensagem("[vs_Objetivo]")]
        Objetivo = 5
    }


}
