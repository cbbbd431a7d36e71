/*
 * Byte-backed source of a commercial value: typed by the user, or refreshed from product cost, a
 * custom formula, or the origin company's value.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum OrigemValorComercial : byte
    {
        /// <summary>
        /// Manual entry is 0, so it is the default.
        /// </summary>
        [Description("Definir manualmente (Informado pelo usuário)")]
        DefinirManualmente = 0,

        [Description("Atualizar com o custo do produto")]
        AtualizarComCustoProduto = 1,

        [Description("Atualizar com fórmula personalizada")]
        AtualizarComFormulaPersonalizada = 2,

        [Description("Atualizar com valor comercial empresa origem")]
        AtualizarComValorComercialEmpresaOrigem = 3,
    }
}
