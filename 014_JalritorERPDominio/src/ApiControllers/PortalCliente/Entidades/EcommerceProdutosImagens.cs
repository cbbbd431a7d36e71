/*
 * Per-product text and image data: a product label, two text fields and image strings, whose list
 * is not created here.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    public class EcommerceProdutosImagens
    {
        public string Produto { get; set; }
        public string Texto { get; set; }
        public string TextoEcommerce { get; set; }
        public List<string> Imagens { get; set; }
    }
}
