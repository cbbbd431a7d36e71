// Member of TAB_Culturas that the prescription portal integration (RegrasDeNegocio/IntegracaoAgrotoxicosPortal)
// matches the portal's crops by, written from those users; the map leaves the column to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Culturas
    {
        public int? CodCulturasIntegracaoReceituarioPortal { get; set; }
    }
}
