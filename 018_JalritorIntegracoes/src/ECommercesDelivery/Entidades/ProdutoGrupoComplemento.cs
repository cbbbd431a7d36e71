/*
 * Links a complement group's integration code to a product id together with its TipoOpcional; it
 * holds no logic.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoGrupoComplemento
    {
        #region Atributos
        public int Cod { get; set; }
        public int CodProdutoECommerceDelivery { get; set; }
        public string CodigoIntegracao { get; set; }
        public TipoOpcional TipoOpcional { get; set; }
        #endregion

    }
}
