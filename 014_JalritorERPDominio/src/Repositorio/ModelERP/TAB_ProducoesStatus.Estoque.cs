// Members of TAB_ProducoesStatus that the stock rules (available stock, stock reports) read; the map leaves them to
// EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducoesStatus
    {
        public bool? AtualizarEstoqueDisponivelProdutoASerProduzido { get; set; }
        public bool? AtualizarEstoqueDisponivelComponentes { get; set; }
    }
}
