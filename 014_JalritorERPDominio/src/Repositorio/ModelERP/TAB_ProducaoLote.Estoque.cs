// Members of TAB_ProducaoLote that the available stock reads by lot; the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducaoLote
    {
        public string Lote { get; set; }
        public decimal? Quantidade { get; set; }
    }
}
