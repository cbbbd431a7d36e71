// Members of TAB_ProdutosCodigoBarra that the product search by barcode read, written from those users; the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosCodigoBarra
    {
        public string CodigoBarra { get; set; }
    }
}
