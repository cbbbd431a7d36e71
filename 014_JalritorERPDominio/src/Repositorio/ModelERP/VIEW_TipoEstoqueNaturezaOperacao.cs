
/*
 * Plain settable record that links CodNaturezaOperacao to an integer stock type and a
 * ControlarEstoque text value.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_TipoEstoqueNaturezaOperacao
    {
        public VIEW_TipoEstoqueNaturezaOperacao()
        {

        }

        public int CodNaturezaOperacao { get; set; }

        public int TipoEstoque { get; set; }

        public string ControlarEstoque { get; set; }
    }
}
