/*
 * Lists the freight kinds an imported order can carry, each with a Portuguese label in its
 * Description attribute that a screen or report can show. Every member has an explicit number, so
 * reordering the members changes no value.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// Freight of an order read from a store.
    /// </summary>
    public enum TipoFrete
    {
        /// <summary>
        /// Zero is also the default of any TipoFrete field, so an order whose freight was never set
        /// reads as SemFrete.
        /// </summary>
        [Description("Sem frete")]
        SemFrete = 0,
        [Description("Grátis")]
        Gratis = 1,
        [Description("Pago")]
        Pago = 2,
        [Description("Fixo")]
        Fixo = 3,
        [Description("Fixo por loja")]
        FixoPorLoja = 4,
        [Description("Correio")]
        Correio = 5,
        [Description("Com valor de frete")]
        ValorFrete = 6,
        [Description("Sem valor de frete")]
        SemValorFrete = 7,
        [Description("CIF")]
        CIF = 8,
        [Description("FOB")]
        FOB = 9,
        [Description("Por conta do remetente")]
        PorContaDoRemetente = 10,
        [Description("Por conta do destinatário")]
        PorContaDoDestinatario = 11,
        [Description("Contratação do frete pelo destinatário")]
        ContratacaoFreteDestinatario = 12,
        [Description("Não se aplica")]
        NaoAplica = 13
    }
}
