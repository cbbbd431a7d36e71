/*
 * Plain data shape for one e-commerce/operation-nature link, carrying the operation nature's
 * description alongside the link's keys and integration identifier.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.NaturezaOperacao.Entidades {
    public class MV_EcommerceNaturezaOperacao {

        #region Properties

        public int Cod { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public int CodECommerce { get; set; }

        public string IntegracaoID { get; set; }

        public string NaturezaOperacao { get; set; }

        #endregion
    }
}
