namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// A variant is sent as a simple product of its own, with the product's call.
    /// </summary>
    public class VariantUpdateRequest : ProductUpdateRequest
    {
    }
}
