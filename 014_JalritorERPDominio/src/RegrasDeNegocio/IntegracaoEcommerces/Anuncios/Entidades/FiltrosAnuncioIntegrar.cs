/*
 * Plain data carrier with one settable integer field, Cod, and no behaviour.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios.Entidades
{
    public class FiltrosAnuncioIntegrar
    {
        public int Cod { get; set; }
    }
}
