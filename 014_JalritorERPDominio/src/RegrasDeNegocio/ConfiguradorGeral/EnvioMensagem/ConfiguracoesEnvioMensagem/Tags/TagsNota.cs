/*
 * Lists the placeholders for invoice messages. Each member pairs a label in Description with a
 * bracketed token in TagMensagem, and member 0, named after the enum, is the default value and has
 * an empty token. Values are explicit from 0 to 9.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags
{
    public enum TagsNota
    {
        [Description("Tags Nota")]
        [TagMensagem("")]
        TagsNota = 0,

        [Description("Empresa")]
        [TagMensagem("[emp_Descricao]")]
        PesoLiquido = 1,

        [Description("Número Nota")]
        [TagMensagem("[nt_Numero]")]
        NumeroNota = 2,

        [Description("Nome Cliente")]
        [TagMensagem("[cli_Descricao]")]
        NomeCliente = 3,

        [Description("Natureza Operação")]
        [TagMensagem("[nat_Descricao]")]
        NaturezaOperacao = 4,

        [Description("Data/Hora Emissão")]
        [TagMensagem("[nt_DataHoraEmissao]")]
        DataHoraEmissao = 5,

        [Description("Quantidade Total Nota")]
        [TagMensagem("[nt_QuantidadeTotal]")]
        QuantidadeTotalNota = 6,

        [Description("Valor Total Nota")]
        [TagMensagem("[nt_ValorTotal]")]
        ValorTotalNota = 7,

        [Description("Placa")]
        [TagMensagem("[nt_Placa]")]
        Placa = 8,

        /// <summary>
        /// ChaveNFe, value 9, is the highest member; a member added after it without a value gets
        /// 10 implicitly.
        /// </summary>
        [Description("Chave NFe")]
        [TagMensagem("[nt_ChaveNFe]")]
        ChaveNFe = 9

    }

}
