/*
 * Lists social contribution codes, each member's value equal to the code in its Description, so
 * casting 51 gives _51 and back. Codes come in groups: 1 to 4 non-cumulative, 31 and 32 by
 * substitution, 51 to 54 cumulative, 70 to 72, and 99.
 */
using System.ComponentModel;

namespace Jalritor.Impostos {
    public enum CodigoContribuicaoSocial {
        /// <summary>
        /// 0 is the default, so an unset field falls to NaoInformado_SegueProduto; its label ties
        /// it to the product's setting.
        /// </summary>
        [Description("Não Informado (Configuração no Produto) - Ou não informado apenas")]
        NaoInformado_SegueProduto = 0,
        [Description("01-Contribuição não-cumulativa apurada a alíquota básica")]
        _01 = 1,
        [Description("02-Contribuição não-cumulativa apurada a alíquotas diferenciadas")]
        _02 = 2,
        [Description("03-Contribuição não-cumulativa apurada a alíquota por unidade de medida de produto")]
        _03 = 3,
        [Description("04-Contribuição não-cumulativa apurada a alíquota básica – Atividade Imobiliária")]
        _04 = 4,
        [Description("31-Contribuição apurada por substituição tributária")]
        _31 = 31,
        [Description("32-Contribuição apurada por substituição tributária – Vendas à Zona Franca de Manaus")]
        _32 = 32,
        [Description("51-Contribuição cumulativa apurada a alíquota básica")]
        _51 = 51,
        [Description("52-Contribuição cumulativa apurada a alíquotas diferenciadas")]
        _52 = 52,
        [Description("53-Contribuição cumulativa apurada a alíquota por unidade de medida de produto")]
        _53 = 53,
        [Description("54-Contribuição cumulativa apurada a alíquota básica – Atividade Imobiliária")]
        _54 = 54,
        /// <summary>
        /// Values between the groups are unnamed; casting an int such as 5 yields a value that
        /// Enum.IsDefined rejects.
        /// </summary>
        [Description("70-Contribuição apurada da Atividade Imobiliária - RET")]
        _70 = 70,
        [Description("71-Contribuição apurada de SCP – Incidência Não Cumulativa")]
        _71 = 71,
        [Description("72-Contribuição apurada de SCP – Incidência Cumulativa")]
        _72 = 72,
        [Description("99-Contribuição para o PIS/Pasep – Folha de Salários")]
        _99 = 99,
    }
}
