/*
 * Values start at 1, so default(SituacaoPedido), which is 0, matches no named member.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.ApiControllers.Entidades
{
    public enum SituacaoPedido
    {
        Normal = 1,
        Cancelado = 2,
    }
}
