/*
 * Plain data shape for one e-commerce/price-type link, holding the keys, the integration
 * identifier and a ProdutosPrecosTipos text field.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.ProdutosPrecosTipos.Entidades {
    public class MV_EcommerceProdutosPrecosTipos {

        #region Properties

        public int Cod { get; set; }

        public int CodProdutosPrecosTipos { get; set; }

        public int CodECommerce { get; set; }

        public string IntegracaoID { get; set; }

        public string ProdutosPrecosTipos { get; set; }

        #endregion
    }
}
