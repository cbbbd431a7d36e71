/*
 * Changes an ad's status on the external e-commerce platform and records the same status on the
 * local ad row. Alterar calls the platform first and only then updates and saves the local record,
 * so a remote call that throws leaves the database untouched. AlterarStatusAnuncioIntegracao can
 * also be called alone to update just the local status.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios;
using Jalritor.Integracoes.ECommerces;
using System.Data.Entity;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios
{
    public class AlterarStatusAnuncio
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Passing a context lets these changes join the caller's unit of work instead of a
        /// separate one.
        /// </summary>
        public AlterarStatusAnuncio(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Alterar(int codECommerce, int codAnuncio, string codigoProdutoIntegracao, string status)
        {
            var ecommerce = new ECommerces(new ConfiguracaoEcommerce(codECommerce, _db).RetornaConfiguracao());
            ecommerce.AlterarStatusAnuncio(codigoProdutoIntegracao, status);
            AlterarStatusAnuncioIntegracao(codAnuncio, status, persisteEntidade: true);
        }

        public void AlterarStatusAnuncioIntegracao(int codAnuncio, string status, bool persisteEntidade = true)
        {
            TAB_ProdutosEcommerceAnuncios anuncio = new PesquisarAnuncios(_db).Pesquisar(codAnuncio);
            anuncio.StatusAnuncioIntegracao = status;

            _db.Entry(anuncio).State = EntityState.Modified;

            if (persisteEntidade)
                _db.SaveChanges();
        }


    }
}
