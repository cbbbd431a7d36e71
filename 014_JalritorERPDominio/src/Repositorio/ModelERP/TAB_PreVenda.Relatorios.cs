// Members of TAB_PreVenda that the reports (Relatorios/) read, written from those users; the map leaves them
// to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVenda
    {
        /// <summary>The note the pre-sale was billed on.</summary>
        public int? CodNotas { get; set; }
    }
}
