/*
 * Byte-backed buyer presence indicator whose descriptions begin with the numeric code that the
 * member holds, so the text shown and the stored value agree.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum IndicadorPresenca : byte
    {
        /// <summary>
        /// Zero is the type's default, and its description marks cases where the indicator does not
        /// apply.
        /// </summary>
        [Description("0 - Não se Aplica (NF Complementar ou Ajuste)")]
        NaoInformado = 0,

        [Description("1 - Operação presencial")]
        OperacaoPresencial = 1,

        [Description("2 - Operação não presencial, pela Internet")]
        OperacaoNaoPresencialInternet = 2,

        [Description("3 - Operação não presencial, Teleatendimento")]
        OperacaoNaoPresencialTeleAtendimento = 3,

        [Description("4 - NFCe - Operação com entrega a domicílio")]
        OperacaoNFCeEntregaDomicilio = 4,

        [Description("5 - Operação presencial, fora do estabelecimento;")]
        OperacaoPresencialForaEstabelecimento = 5,

        /// <summary>
        /// The value jumps from 5 to 9, so codes 6 to 8 have no member.
        /// </summary>
        [Description("9 - Operação não presencial, outros")]
        OperacaoNaoPresencialOutros = 9
    }
}
