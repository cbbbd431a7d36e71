
/*
 * Plain settable record that maps an integer stock type to an integer ControlarGradeLote value.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_TipoEstoqueControlarGradeLote
    {
        public VIEW_TipoEstoqueControlarGradeLote()
        {

        }

        public int TipoEstoque { get; set; }

        public int ControlarGradeLote { get; set; }
    }
}
