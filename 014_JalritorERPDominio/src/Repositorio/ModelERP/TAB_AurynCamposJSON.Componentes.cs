// Members of TAB_AurynCamposJSON that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_AurynCamposJSON : IEntidade
    {
        public string DescricaoGrupo { get; set; }
        public string DescricaoCampo { get; set; }
        public string DescricaoCampoFilho { get; set; }
    }
}
