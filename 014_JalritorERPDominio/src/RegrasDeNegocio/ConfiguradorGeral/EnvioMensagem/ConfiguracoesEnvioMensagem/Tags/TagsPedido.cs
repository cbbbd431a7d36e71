/*
 * Lists the placeholders for order messages, pairing a Description label with a ped_-prefixed
 * TagMensagem token for each member after the default one.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags
{
    public enum TagsPedido
    {
        /// <summary>
        /// Because default is 0, TagsPedido is the default value. Empresa and Numero take 1 and 2
        /// implicitly, and NumeroOrigem = 3 continues that sequence, so dropping the explicit
        /// numbers would change nothing, while reordering the first members would.
        /// </summary>
        [Description("Tags Pedido")]
        [TagMensagem("")]
        TagsPedido = default,

        [Description("Empresa")]
        [TagMensagem("[ped_Empresa]")]
        Empresa,

        [Description("Numero")]
        [TagMensagem("[ped_Numero]")]
        Numero,

        [Description("Numero de Origem")]
        [TagMensagem("[ped_NumeroOrigem]")]
        NumeroOrigem = 3,

        [Description("Descrição Cliente")]
        [TagMensagem("[ped_cli_Descricao]")]
        DescricaoCliente = 4,

        [Description("Nome Fantasia Cliente")]
        [TagMensagem("[ped_cli_NomeFantasia]")]
        NomeFantasiaCliente = 5,

        [Description("Data")]
        [TagMensagem("[ped_Data]")]
        Data = 6,

        [Description("Data Entrega")]
        [TagMensagem("[ped_DataEntrega]")]
        DataEntrega = 7,

        [Description("Vendedor")]
        [TagMensagem("[ped_fn_Descricao]")]
        Vendedor = 8,

        [Description("Valor Total")]
        [TagMensagem("[ped_ValorTotal]")]
        ValorTotal = 9,
    }

}
