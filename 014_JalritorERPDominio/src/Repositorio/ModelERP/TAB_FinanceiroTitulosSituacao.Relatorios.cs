// Members of TAB_FinanceiroTitulosSituacao that the reports (Relatorios/) read, written from those users; the map leaves them
// to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroTitulosSituacao
    {
        /// <summary>99: the titles in this situation are credits or advances.</summary>
        public int? Tipo { get; set; }
    }
}
