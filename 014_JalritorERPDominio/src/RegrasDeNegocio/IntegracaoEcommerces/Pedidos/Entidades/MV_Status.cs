/*
 * Pairs an optional status code with its description, visible only inside this assembly.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Pedidos.Entidades
{
    internal sealed class MV_Status
    {
        internal int? CodStatus { get; set; }
        internal string DescricaoStatus { get; set; }
    }
}
