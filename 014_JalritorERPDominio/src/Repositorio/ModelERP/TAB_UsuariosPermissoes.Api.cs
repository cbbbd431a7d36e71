// Members of TAB_UsuariosPermissoes that the mobile API's titles (0: receivables/payables not blocked) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_UsuariosPermissoes
    {
        public int? BloquearContasReceber { get; set; }
        public int? BloquearContasPagar { get; set; }
    }
}
