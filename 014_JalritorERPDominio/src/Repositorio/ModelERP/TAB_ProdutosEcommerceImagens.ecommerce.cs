// Members of TAB_ProdutosEcommerceImagens (an image's link to a store) that the product integration
// reads and writes; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosEcommerceImagens
    {
        /// <summary>
        /// The image's code on the store.
        /// </summary>
        public int? CodigoEcommerceIntegracao { get; set; }
        public string NomeArquivo { get; set; }
        public string URLImagem { get; set; }
    }
}
