/*
 * Plain settable data holder grouping two integer codes and a string code with a TipoECommerce
 * value, with no behaviour or validation of its own.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios.Entidades
{
    public class MV_AnunciosAssociar
    {
        public int CodAnuncio { get; set; }
        public string CodigoAnuncioIntegracao { get; set; }
        public int CodECommerces { get; set; }
        public TipoECommerce TipoECommerce { get; set; }
    }
}
