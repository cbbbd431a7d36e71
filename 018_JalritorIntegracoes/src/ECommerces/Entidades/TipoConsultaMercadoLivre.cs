using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// What a Mercado Livre listing query returns: the seller's products or catalogue products.
    /// </summary>
    public enum TipoConsultaMercadoLivre
    {
        [Description("Produtos")]
        Produtos = 0,
        [Description("Catálogos")]
        Catalogos = 1
    }
}
