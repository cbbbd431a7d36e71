using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces
{
    public enum Tipo
    {
        [Description("Integrados")]
        Integrados = 1,
        [Description("Não Integrados")]
        NaoIntegrados = 2,
        [Description("Todos")]
        Todos = 3
    }
}
