/*
 * Search filters for integrated products: SKU, name, paging, a list of associated IDs that is null
 * unless set, and a TipoConsultaMercadoLivre mode.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoIntegradoFiltros
    {
        public string SKU { get; set; }
        public string Nome { get; set; }
        public int RegistrosPorPagina { get; set; }
        public int PaginaCorrente { get; set; }
        public List<string> IDsAssociados { get; set; }
        public TipoConsultaMercadoLivre TipoConsultaMercadoLivre { get; set; }
    }
}
