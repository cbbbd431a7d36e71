/*
 * Input for GravarAnuncioVariantes. There Editar, not Cod, decides between update and insert, and
 * a zero listing code leaves the stored link unchanged.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante.Entidades
{
    public class MV_ProdutoAnuncioVariantes
    {
        public int Cod { get; set; }
        public string CodigoVarianteIntegracao { get; set; }

        public int CodProdutosECommerceAnuncios { get; set; }

        public int? CodProdutosGradeTipo { get; set; }

        public DateTime? DataIntegracao { get; set; }

        public bool Editar { get; set; }

        /// <summary>
        /// This object is assigned as given onto the variant's navigation property.
        /// </summary>
        public TAB_ProdutosEcommerceAnuncios TAB_ProdutosECommerceAnuncios { get; set; }
    }
}
