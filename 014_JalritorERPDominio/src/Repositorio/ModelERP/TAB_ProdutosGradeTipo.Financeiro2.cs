// Members of TAB_ProdutosGradeTipo that the product grids import writes (whether the row and the
// column of a size are active); the map leaves them to EF's conventions. Validar with no arguments
// runs the inclusion rules of the base class.
using Jalritor.ERP.Dominio.RegrasDeNegocio;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGradeTipo : EntidadeRN
    {
        public bool? AtivoLinha { get; set; }
        public bool? AtivoColuna { get; set; }

        public new void Validar()
        {
            base.Validar();
        }
    }
}
