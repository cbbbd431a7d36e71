/*
 * Lists the stages of an imported order with explicit numbers and Portuguese labels in Description
 * attributes; unlike TipoSituacao, no two members share a value.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// Stage of an order read from a store, as the ERP imports it.
    /// </summary>
    public enum TipoStatus
    {
        /// <summary>
        /// Zero, the value an unset field holds, is Default, labelled Padrão.
        /// </summary>
        [Description("Padrão")]
        Default = 0,
        [Description("Aberto")]
        Aberto = 1,
        [Description("Aguardando")]
        Aguardando = 2,
        [Description("Aprovado")]
        Aprovado = 3,
        [Description("Orçamento")]
        Orcamento = 4,
        [Description("Fatura")]
        Fatura = 5,
        [Description("Fechado")]
        Fechado = 6,
        [Description("Finalizado")]
        Finalizado = 7,
        [Description("Concluído")]
        Concluido = 8,
        [Description("Ativo")]
        Ativo = 9,
        [Description("Arquivado")]
        Arquivado = 10
    }
}
