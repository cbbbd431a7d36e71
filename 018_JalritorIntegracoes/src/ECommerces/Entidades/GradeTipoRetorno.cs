/*
 * One page of grid type results with total, page and page size; ListaGradesTipos starts empty so
 * callers can add to it directly.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class GradeTipoRetorno
    {
        public GradeTipoRetorno()
        {
            ListaGradesTipos = new List<GradeTipoIntegrada>();
        }
        public int TotalGradesTipo { get; set; }
        public int Pagina { get; set; }
        public int RegistrosPorPagina { get; set; }
        public List<GradeTipoIntegrada> ListaGradesTipos { get; set; }
    }
}
