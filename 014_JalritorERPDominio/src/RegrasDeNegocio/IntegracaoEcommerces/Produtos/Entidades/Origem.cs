/*
 * Product origin, PDVSinc at 1 or ERP at 2; the default 0 matches neither.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public enum Origem
    {
        [Description("PDVSinc")]
        PDVSinc = 1,

        [Description("ERP")]
        ERP = 2
    }
}
