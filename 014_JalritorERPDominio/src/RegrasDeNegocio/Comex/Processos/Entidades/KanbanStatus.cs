/*
 * One kanban column: an id, a title, and the process cards listed under it.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades
{
    public class KanbanStatus
    {
        public int id { get; set; }
        public string titulo { get; set; }
        public List<KanbanProcessos> processos { get; set; }
    }
}
