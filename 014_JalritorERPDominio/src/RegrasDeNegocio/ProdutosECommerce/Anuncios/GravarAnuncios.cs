/*
 * Creates or updates a listing row from MV_ProdutosEcommerceAnuncios and returns the entity. A Cod
 * above zero loads the existing row and validates it as Alteracao; zero or negative builds a new
 * object validated as Insercao. The fields are copied before Validar runs, and the entity is only
 * added or marked Modified afterwards. If validation fails on insert, the new object was never
 * added to the context. On update, the loaded, tracked entity already holds the new values.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios
{
    public class GravarAnuncios
    {
        private DataBaseEntities _db;

        public GravarAnuncios(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// insere/atualiza um anuncio no banco de dados
        /// - somente grava o anuncio, o vinculo serif realizado outra classe
        /// </summary>
        /// <param name="mvProdutosEcommerceAnuncios"></param>
        public TAB_ProdutosEcommerceAnuncios Gravar(MV_ProdutosEcommerceAnuncios mvProdutosEcommerceAnuncios, bool persisteEntidade = true)
        {
            try
            {
                TAB_ProdutosEcommerceAnuncios anuncio;
                TipoDeValidacao tipoValidacao;

                // atualização
                if (mvProdutosEcommerceAnuncios.Cod > 0)
                {
                    // Find returns null for an unknown Cod, which is turned into a business-rule
                    // message asking the user to search again.
                    anuncio = _db.TAB_ProdutosEcommerceAnuncios.Find(mvProdutosEcommerceAnuncios.Cod);
                    if (anuncio == null)
                        throw new RegraDeNegocioException("Anúncio não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = TipoDeValidacao.Alteracao;
                }
                else // inserção
                {
                    tipoValidacao = TipoDeValidacao.Insercao;
                    anuncio = new TAB_ProdutosEcommerceAnuncios();
                }
                // A null, empty or whitespace integration code keeps the stored value on update
                // and leaves it unset on insert. The fields after this are overwritten
                // unconditionally, nulls included.
                if (!string.IsNullOrWhiteSpace(mvProdutosEcommerceAnuncios.CodProdutoIntegracao))
                    anuncio.CodProdutoIntegracao = mvProdutosEcommerceAnuncios.CodProdutoIntegracao;
                anuncio.CodProdutosEcommerce = mvProdutosEcommerceAnuncios.CodProdutosEcommerce;
                anuncio.Descricao = mvProdutosEcommerceAnuncios.Descricao;
                anuncio.Preco = mvProdutosEcommerceAnuncios.Preco;
                anuncio.TipoAnuncioIntegracao = mvProdutosEcommerceAnuncios.TipoAnuncioIntegracao;
                anuncio.StatusAnuncioIntegracao = mvProdutosEcommerceAnuncios.StatusAnuncioIntegracao;

                // validar a entidade
                anuncio.Validar(tipoValidacao, _db);

                // An update marks the whole entity Modified, so every column is written; an insert
                // adds the new object.
                if (tipoValidacao == TipoDeValidacao.Alteracao)
                    _db.Entry(anuncio).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProdutosEcommerceAnuncios.Add(anuncio);
                
                // With persisteEntidade false, the returned entity is only pending, and the caller
                // must save on the same context.
                if (persisteEntidade)
                    _db.SaveChanges();
                return anuncio;
            }
            catch (RegraDeNegocioException ex)
            {
                // Throw a new RegraDeNegocio Exception including the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
