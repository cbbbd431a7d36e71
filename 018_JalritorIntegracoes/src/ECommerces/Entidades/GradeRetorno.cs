/*
 * One page of grid results: the total count, the page and page size, and the GradeIntegrada items,
 * whose list starts empty so it can be filled without a null check.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class GradeRetorno
    {

        public GradeRetorno()
        {
            ListaGrades = new List<GradeIntegrada>();
        }

        public int TotalGrades { get; set; }
        public int Pagina { get; set; }
        public int RegistrosPorPagina { get; set; }
        public List<GradeIntegrada> ListaGrades { get; set; }

    }
}
