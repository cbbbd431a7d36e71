/*
 * Optional item read back from a platform, holding only its integration code and name.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoOpcionalIntegrado
    {
        #region Atributos
        public string CodigoProdutoOpcionalIntegracao { get; set; }
        public string Nome { get; set; }
        #endregion
    }
}
