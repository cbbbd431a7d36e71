// Written from its caller (the product's ad status change of the store integrations): the local ad status
// of a product's link to a store, like the ads' own AlterarStatusAnuncioIntegracao.
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto
{
    public class GravarProdutos
    {
        private DataBaseEntities _db;

        public GravarProdutos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Sets only the local status of the product's link. Pass false to defer saving to the
        /// caller's shared context.
        /// </summary>
        public void AlterarStatusAnuncioIntegracao(int codProdutosECommerce, string status, bool persisteEntidade = true)
        {
            var produto = _db.TAB_ProdutosECommerce.Find(codProdutosECommerce);
            if (produto == null)
                throw new RegraDeNegocioException("Produto do e-commerce não encontrado!");

            produto.StatusAnuncioIntegracao = status;

            _db.Entry(produto).State = EntityState.Modified;

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
