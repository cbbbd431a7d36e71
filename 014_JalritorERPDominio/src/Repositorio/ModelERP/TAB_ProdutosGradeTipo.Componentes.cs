// Members of TAB_ProdutosGradeTipo that the combo box fillers (RegrasDeNegocio/Componentes) read and write; the map leaves them to EF's conventions
// (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGradeTipo
    {
        public int? OrdemLinha { get; set; }
        public int? OrdemColuna { get; set; }
    }
}
