// Members of TAB_NotasCentrosCusto that the stock movements report (Relatorios/Estoques/Movimentacoes) reads and
// filters by; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_NotasCentrosCusto
    {
        public int? CodSubCentrosCusto { get; set; }
    }
}
