/*
 * Lists the situations of an imported order, each with a Portuguese label in its Description
 * attribute; every number is fixed explicitly.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// Situation of an order read from a store: running or cancelled.
    /// </summary>
    public enum TipoSituacao
    {
        [Description("Normal")]
        Normal = 0,
        [Description("Aberto")]
        Aberto = 1,
        [Description("Aguardando")]
        Aguardando = 2,
        [Description("Aprovado")]
        Aprovado = 3,
        [Description("Confirmado")]
        Confirmado = 4,
        [Description("Ativo")]
        Ativo = 5,
        [Description("Inativo")]
        Inativo = 6,
        [Description("Retomado")]
        Retomado = 7,
        [Description("Cancelado")]
        Cancelado = 8,
        /// <summary>
        /// Cancelada shares the value 8 with Cancelado, so both names compare equal and ToString of
        /// that value may print either name.
        /// </summary>
        [Description("Cancelado")]
        Cancelada = Cancelado
    }
}
