/*
 * Tracks a purchase request from open, through quotation, to a generated purchase order. The
 * members are declared in a different order from their numbers.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RequisicoesComprasStatus
    {
        [Description("Aberto")]
        Aberto = 1,

        /// <summary>
        /// Enum.GetValues lists the members by number (Aberto 1, EmCotacao 2, Pedido 3,
        /// AguardandoCotacao 4, and so on). A list built that way differs from the order in this
        /// file.
        /// </summary>
        [Description("Aguardando Cotação")]
        AguardandoCotacao = 4,

        [Description("Em Cotação")]
        EmCotacao = 2,

        [Description("Finalizado")]
        Finalizado = 8,

        [Description("Cotação Aguardando Aprovação")]
        CotacaoAguardandoAprovacao = 5,

        [Description("Cotação Aprovada")]
        CotacaoAprovada = 6,

        [Description("Cotação Não Aprovada")]
        CotacaoNaoAprovada = 7,

        [Description("Pedido de Compra Gerado")]
        Pedido = 3,
    }
}
