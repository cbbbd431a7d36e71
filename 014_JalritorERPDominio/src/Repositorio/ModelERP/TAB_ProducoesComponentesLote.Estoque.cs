// Members of TAB_ProducoesComponentesLote that the production component lots (Gravar/Excluir) write and
// read, like the sibling lot tables (TAB_ProducoesCoprodutosSubprodutosLote); the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducoesComponentesLote
    {
        public string Lote { get; set; }
        public System.DateTime? Fabricacao { get; set; }
        public System.DateTime? Validade { get; set; }
    }
}
