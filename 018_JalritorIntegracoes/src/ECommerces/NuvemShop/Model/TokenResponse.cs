namespace Jalritor.Integracoes.ECommerces.NuvemShop.Model
{
    internal class TokenResponse
    {
    }
}
