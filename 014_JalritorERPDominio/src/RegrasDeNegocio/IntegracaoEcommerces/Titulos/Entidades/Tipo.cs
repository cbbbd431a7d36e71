/*
 * Title integration status, Integrados at 1 or PendentesIntegracao at 2, with no option covering
 * both.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades
{
    public enum Tipo
    {
        [Description("Integrados")]
        Integrados = 1,
        [Description("Pendentes de Integração")]
        PendentesIntegracao = 2
    }
}
