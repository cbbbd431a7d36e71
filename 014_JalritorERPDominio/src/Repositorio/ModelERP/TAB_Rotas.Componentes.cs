// Members of TAB_Rotas that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Rotas : IEntidade
    {
        public string Descricao { get; set; }
    }
}
