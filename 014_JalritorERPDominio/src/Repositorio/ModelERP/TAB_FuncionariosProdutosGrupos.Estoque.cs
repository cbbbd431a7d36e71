// Members of TAB_FuncionariosProdutosGrupos that the product search by barcode (groups of the user's employee) read, written from those users; the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FuncionariosProdutosGrupos
    {
        public int? CodFuncionarios { get; set; }
        public int? CodProdutosGrupos { get; set; }
    }
}
