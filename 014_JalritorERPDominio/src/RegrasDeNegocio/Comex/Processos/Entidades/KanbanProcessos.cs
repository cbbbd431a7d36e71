/*
 * Card data for one process on a kanban board. It holds an id, a colour, an optional status, the
 * process number, the arrival date and place, the payment and product totals, and an integer
 * `Container` value.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades
{
    public class KanbanProcessos
    {
        public int Id { get; set; }
        public string Cor { get; set; }
        public int? Status { get; set; }
        public string Numero { get; set; }
        public DateTime? DataChegada { get; set; }
        public string LocalChegada { get; set; }
        public decimal? TotalPagamentosProdutos { get; set; }
        public decimal? TotalProdutos { get; set; }
        public int Container { get; set; }
    }
}
