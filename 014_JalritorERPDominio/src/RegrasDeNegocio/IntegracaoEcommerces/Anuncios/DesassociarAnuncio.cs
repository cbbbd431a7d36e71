/*
 * Detaches an ad from its e-commerce listing by deleting its variant rows and clearing its
 * integration product code. The variant deletions are queued without saving and the ad is marked
 * modified, so when persisteEntidade is true a single SaveChanges at the end commits everything
 * together; when it is false, the caller must save the shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Anuncios
{
    public class DesassociarAnuncio
    {
        private DataBaseEntities _db;
        public DesassociarAnuncio(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Desassociar(int codAnuncio, bool persisteEntidade = true)
        {

            List<int> codigosAnunciosVariantes = _db.TAB_ProdutosEcommerceAnunciosVariantes.Where(anVar => anVar.CodProdutosEcommerceAnuncios == codAnuncio).Select(anVar => anVar.Cod).ToList();

            if (codigosAnunciosVariantes.Count > 0)
            {
                // Each deletion passes false, so nothing is written until the ad itself is
                // updated.
                foreach (int cod in codigosAnunciosVariantes)
                    new ExcluirAnuncioVariantes(_db).Excluir(cod, false);
            }


            TAB_ProdutosEcommerceAnuncios anuncioSelecionado = new PesquisarAnuncios(_db).Pesquisar(codAnuncio);

            anuncioSelecionado.CodProdutoIntegracao = null;

            _db.Entry(anuncioSelecionado).State = EntityState.Modified;

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
