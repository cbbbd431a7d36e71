/*
 * Byte-backed choice of which base the DIFAL calculation uses, each member carrying a display
 * Description and, for two of them, an InformacaoAdicional text explaining the formula.
 */
using Jalritor.Util.Mensagens;
using System.ComponentModel;

namespace Jalritor.Util
{
    /// <summary>
    /// Numbering starts at 1, so a default zero value matches no member.
    /// </summary>
    public enum BaseCalculoDIFAL : byte
    {
        [Description("Base ICMS")]
        BaseICMS = 1,

        [Description("Base Reduzida")]
        [InformacaoAdicional("O cálculo será aplicado utilizando a base reduzida multiplicada pela alíquota do estado de destino (Base Calc x Aliq Destino). Após isso, será subtraído o Valor de ICMS.")]
        BaseReduzida = 2,

        [Description("Base Cheia")]
        [InformacaoAdicional("Para o cálculo do DIFAL será utilizada base cheia, independente de ter redução ou não na Base de ICMS")]
        BaseCheia = 3,

        /// <summary>
        /// The rule's own reduction percentage is taken off the base (TAB_RegrasICMS.BaseCalculoDIFAL).
        /// </summary>
        [Description("Percentual de Redução")]
        PercentualReducao = 4,
    }
}
