/*
 * Carries the fields of one order interaction, all optional, for GravarInteracao to copy into a
 * TAB_PedidosInteracoes row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Interacoes.Entidades
{
    using System;

    public class MV_PedidoInteracoes
    {
        public int? CodUsuarios { get; set; }
        public int? CodPedidos { get; set; }
        public DateTime? Data { get; set; }
        public int? Status { get; set; }
        public string Texto { get; set; }
    }
}
