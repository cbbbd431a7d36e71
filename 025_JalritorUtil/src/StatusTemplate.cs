/*
 * Template review statuses from 1 to 12 with display descriptions; the active state is split into
 * four members by quality: pending, high, medium and low.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum StatusTemplate
    {
        /// <summary>
        /// Numbering starts at 1, so a default zero matches no status.
        /// </summary>
        [Description("Em Análise")]
        EmAnalise = 1,

        [Description("Rejeitado")]
        Rejeitado = 2,

        [Description("Ativo - Qualidade Pendente")]
        AtivoQualidadePendente = 3,

        [Description("Ativo - Alta Qualidade")]
        AtivoAltaQualidade = 4,

        [Description("Ativo - Qualidade Media")]
        AtivoQualidadeMedia = 5,

        [Description("Ativo - Qualidade Baixa")]
        AtivoQualidadeBaixa = 6,

        [Description("Pausado")]
        Pausado = 7,

        [Description("Desabilitado")]
        Desabilitado = 8,

        [Description("Apelação Solicitada")]
        ApelacaoSolicitada = 9,

        [Description("Inativo")]
        Inativo = 10,
        [Description("Excluído")]
        Excluido = 11,
        [Description("Erro")]
        Erro = 12
    }
}
