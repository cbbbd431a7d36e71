// Member of TAB_FinanceiroTitulosSituacao that the titles' SQL (sit.Descricao) and the customers'
// financial position report read; the map leaves it to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroTitulosSituacao
    {
        public string Descricao { get; set; }
    }
}
