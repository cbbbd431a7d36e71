// Members of TAB_IndicadoresNewRepositorioMetas that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_IndicadoresNewRepositorioMetas
    {
        public Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.FonteDados FonteDados { get; set; }
        public int TipoAgrupamento { get; set; }
    }
}
