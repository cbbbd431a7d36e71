namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// A variant is a simple product of its own: the reply is the product's.
    /// </summary>
    public class VariantDeleteResponse : ProductDeleteResponse
    {
    }
}
