// Members of TAB_ClientesFuncionarios that the mobile API (the salespeople a customer is linked to) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesFuncionarios
    {
        public int? CodFuncionarios { get; set; }
    }
}
