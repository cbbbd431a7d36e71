/*
 * Situations a bank reconciliation entry can show in the report, each with a display Description.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria
{
    /// <summary>
    /// Enumerador de tipo de situação de lançamento
    /// </summary>
    public enum SituacaoLancamento
    {
        [Description("Conciliado")]
        Conciliado = 1,
        [Description("Não Conciliado")]
        NaoConciliado = 2,
        [Description("Recomendacao")]
        Recomendacao = 3,
        [Description("Saldo do Dia Igual")]
        SaldoDiaIgual = 4,
        [Description("Saldo do Dia Diferente")]
        SaldoDiaDiferente = 5,
        /// <summary>
        /// Its Description marks it as an automatic entry that was ignored, which the member name
        /// alone does not say.
        /// </summary>
        [Description("Lançamento automático ignorado")]
        Ignorado = 6
    }
}
