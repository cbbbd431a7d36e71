// Members of TAB_ProdutosGradeTipoCodigosExterno that the label barcode search and the mobile grid codes read, written from those users; the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGradeTipoCodigosExterno
    {
        public string CodigoExterno { get; set; }
    }
}
