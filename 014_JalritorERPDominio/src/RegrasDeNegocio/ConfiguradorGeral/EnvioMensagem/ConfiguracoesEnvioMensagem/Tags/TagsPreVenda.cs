/*
 * Lists the placeholders for pre-sale messages. Each member pairs a Description label with a
 * pv_-prefixed TagMensagem token, and member 0, the default value, has an empty token.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags
{
    public enum TagsPreVenda
    {
        [Description("Tags Pré-Venda")]
        [TagMensagem("")]
        TagsPreVenda = default,

        /// <summary>
        /// No member after the default has an explicit value, so Empresa is 1 and ValorTotal is 9;
        /// inserting a member shifts every later value by one.
        /// </summary>
        [Description("Empresa")]
        [TagMensagem("[pv_Empresa]")]
        Empresa,

        [Description("Numero")]
        [TagMensagem("[pv_Numero]")]
        Numero,

        [Description("Numero de Origem")]
        [TagMensagem("[pv_NumeroOrigem]")]
        NumeroOrigem,

        [Description("Descrição Cliente")]
        [TagMensagem("[pv_cli_Descricao]")]
        DescricaoCliente,

        [Description("Descrição Consumidor Final")]
        [TagMensagem("[pv_cli_ConsumidorFinal]")]
        ConsumidorFinal,

        [Description("Nome Fantasia Cliente")]
        [TagMensagem("[pv_cli_NomeFantasia]")]
        NomeFantasiaCliente,

        [Description("Data")]
        [TagMensagem("[pv_Data]")]
        Data,

        [Description("Vendedor")]
        [TagMensagem("[pv_fn_Descricao]")]
        Vendedor,

        [Description("Valor Total")]
        [TagMensagem("[pv_ValorTotal]")]
        ValorTotal,
    }

}
