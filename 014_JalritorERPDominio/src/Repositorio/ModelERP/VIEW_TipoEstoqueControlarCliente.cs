
/*
 * Plain settable record that maps an integer stock type to a ControlaCliente text value.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_TipoEstoqueControlarCliente
    {
        public VIEW_TipoEstoqueControlarCliente()
        {

        }

        public int TipoEstoque { get; set; }

        public string ControlaCliente { get; set; }
    }
}
