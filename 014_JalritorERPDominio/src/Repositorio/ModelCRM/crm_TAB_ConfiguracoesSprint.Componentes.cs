// Members of crm_TAB_ConfiguracoesSprint that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public partial class crm_TAB_ConfiguracoesSprint : IEntidade
    {
    }
}
