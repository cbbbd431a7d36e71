namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Model
{
    /// <summary>
    /// A meta tag of a product (the keywords go as one tag of type "keywords").
    /// </summary>
    public class ProductMetatag
    {
        public string type { get; set; }
        public string content { get; set; }
    }
}
