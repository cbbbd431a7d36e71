// Members of TAB_SubCentrosCusto that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_SubCentrosCusto
    {
        public string Descricao { get; set; }
        public byte Situacao { get; set; }
    }
}
