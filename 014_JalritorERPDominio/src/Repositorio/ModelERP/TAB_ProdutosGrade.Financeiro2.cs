// The product grids import validates each new grid before adding it (Validar with no arguments:
// the inclusion rules of the base class).
using Jalritor.ERP.Dominio.RegrasDeNegocio;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrade : EntidadeRN
    {
        public new void Validar()
        {
            base.Validar();
        }
    }
}
