namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces
{
    /// <summary>
    /// Where an e-commerce integration was started: a product import, or the integration window
    /// (modal) of a screen.
    /// </summary>
    public enum OrigemIntegracao
    {
        Importacao = 1,
        Modal = 2
    }
}
