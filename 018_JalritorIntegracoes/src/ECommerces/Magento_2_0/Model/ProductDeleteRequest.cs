namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The product removal call, the same as a variant's.
    /// </summary>
    public class ProductDeleteRequest : VariantDeleteRequest
    {
    }
}
