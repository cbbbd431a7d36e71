/*
 * Selects whether mobile data covers every salesperson or only those the current user has access
 * to.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoFiltroVendedoresMobile
    {
        [Description("De todos os vendedores")]
        DeTodosVendedores = 1,
        [Description("De vendedores que o usuário tem acesso")]
        DeVendedoresQueUsuarioTemAcesso = 2
    }
}
