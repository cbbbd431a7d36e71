/*
 * Carries a listing's values into GravarAnuncios. There a Cod above zero means update, and a blank
 * CodProdutoIntegracao leaves the stored code untouched.
 */
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios.Entidades
{
    public class MV_ProdutosEcommerceAnuncios
    {
        public int Cod { get; set; }
        public int CodProdutosEcommerce { get; set; }
        public string CodProdutoIntegracao { get; set; }
        public string Descricao { get; set; }
        public decimal Preco { get; set; }
        public string TipoAnuncioIntegracao { get; set; }
        public string StatusAnuncioIntegracao { get; set; }
        /// <summary>
        /// GravarAnuncios does not copy this flag; ExcluirAnuncios sets the stored one itself.
        /// </summary>
        public bool Excluir { get; set; }
    }
}
