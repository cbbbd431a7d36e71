namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades
{
    /// <summary>
    /// A bill's link to a store: the link's code (0 for a new one), the store, the bill and its
    /// code at the store.
    /// </summary>
    public class MV_TitulosECommerce
    {
        public int Cod { get; set; }
        public int CodECommerce { get; set; }
        public int CodFinanceiroTitulos { get; set; }
        public string CodigoTituloIntegracao { get; set; }
    }
}
