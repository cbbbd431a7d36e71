// Member of TAB_ProdutosICMS that the PAF files API (the product tax rows of the state, "I" for
// internal operations) and the product importer read, written from those users; the map leaves the
// column to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosICMS
    {
        public string UF { get; set; }
    }
}
