/*
 * Carries the values for an e-commerce product variant: its integration code, product code, an
 * optional grid type, an optional integration date, an Editar flag and the related product entity.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoVariante.Entidades
{
    public class MV_ProdutosECommerceVariantes
    {
        public int Cod { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
        public int CodProdutosECommerce { get; set; }

        public int? CodProdutosGradeTipo { get; set; }

        public DateTime? DataIntegracao { get; set; }

        public bool Editar { get; set; }
        public TAB_ProdutosECommerce TAB_ProdutosECommerce { get; set; }
    }
}
