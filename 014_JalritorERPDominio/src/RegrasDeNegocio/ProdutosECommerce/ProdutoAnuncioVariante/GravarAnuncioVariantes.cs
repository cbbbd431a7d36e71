/*
 * Inserts or updates a listing variant from MV_ProdutoAnuncioVariantes, without returning it. The
 * Editar flag selects the path. When true, the row is loaded by Cod and validated as Alteracao;
 * otherwise a new object is validated as Insercao. Fields are copied and validated before the
 * entity is added or marked Modified, so a failed insert never reaches the context.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante
{
    public class GravarAnuncioVariantes
    {
        private DataBaseEntities _db;
        public GravarAnuncioVariantes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Grava uma variante de anuncio do ecommerce
        /// </summary>
        /// <param name="mvProdutoAnuncioVariantes"></param>
        public void Gravar(MV_ProdutoAnuncioVariantes mvProdutoAnuncioVariantes, bool persisteEntidade = true)
        {
            try
            {
                TAB_ProdutosEcommerceAnunciosVariantes anuncioVariante = new TAB_ProdutosEcommerceAnunciosVariantes();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Insercao;

                // Editar drives the path regardless of Cod. A Cod above zero with Editar false
                // still inserts a new row.
                if (mvProdutoAnuncioVariantes.Editar)
                {
                    anuncioVariante = _db.TAB_ProdutosEcommerceAnunciosVariantes.Find(mvProdutoAnuncioVariantes.Cod);

                    if (anuncioVariante == null)
                        throw new RegraDeNegocioException("Variante do anuncio não foi encontrada, não foi possível realizar a atualização.");
                    tipoValidacao = TipoDeValidacao.Alteracao;
                }
                // A zero listing code keeps the existing link on update and leaves the new
                // object's link unset on insert.
                if (mvProdutoAnuncioVariantes.CodProdutosECommerceAnuncios != 0)
                    anuncioVariante.CodProdutosEcommerceAnuncios = mvProdutoAnuncioVariantes.CodProdutosECommerceAnuncios;
                // The remaining fields are copied unconditionally, so nulls overwrite stored
                // values.
                anuncioVariante.CodVarianteIntegracao = mvProdutoAnuncioVariantes.CodigoVarianteIntegracao;
                anuncioVariante.CodProdutosGradeTipo = mvProdutoAnuncioVariantes.CodProdutosGradeTipo;
                anuncioVariante.DataIntegracao = mvProdutoAnuncioVariantes.DataIntegracao;
                // The navigation object is assigned as given, even null, alongside the foreign key
                // set above.
                anuncioVariante.TAB_ProdutosEcommerceAnuncios = mvProdutoAnuncioVariantes.TAB_ProdutosECommerceAnuncios;

                // validar entidade
                anuncioVariante.Validar(tipoValidacao, _db);

                // Editar is tested again to pick between marking the whole entity Modified and
                // adding the new one.
                if (mvProdutoAnuncioVariantes.Editar)
                    _db.Entry(anuncioVariante).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProdutosEcommerceAnunciosVariantes.Add(anuncioVariante);

                // persisitir
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Throw a new RegraDeNegocio Exception including the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
