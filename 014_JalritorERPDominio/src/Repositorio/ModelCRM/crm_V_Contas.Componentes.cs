// Members of crm_V_Contas that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public partial class crm_V_Contas
    {
        public bool Ativo { get; set; }
    }
}
