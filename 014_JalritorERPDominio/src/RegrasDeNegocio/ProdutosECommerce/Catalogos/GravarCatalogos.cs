/*
 * Inserts or updates an e-commerce catalog row from MV_ProdutosECommerceCatalogos and returns the
 * entity. It starts from a new object and the Insercao rule set. A Cod above zero swaps in the
 * stored row and switches to Alteracao. All three fields are then overwritten and validated, and
 * only then is the entity added or marked Modified.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Catalogos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Catalogos
{
    public class GravarCatalogos
    {
        private DataBaseEntities _db;
        public GravarCatalogos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Grava um catalogo de um produto
        /// </summary>
        /// <param name="catalogo"></param>
        public TAB_ProdutosECommerceCatalogos Gravar(MV_ProdutosECommerceCatalogos catalogo, bool persisteEntidade)
        {
            try
            {
                // This new object is discarded on the update path, where Find replaces it.
                TAB_ProdutosECommerceCatalogos catalogodb = new TAB_ProdutosECommerceCatalogos();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Insercao;

                if (catalogo.Cod > 0)
                {
                    catalogodb = _db.TAB_ProdutosECommerceCatalogos.Find(catalogo.Cod);
                    if (catalogodb == null)
                        throw new RegraDeNegocioException("Catálogo não foi encontrado, não foi possível realizar a atualização.");
                    tipoValidacao = TipoDeValidacao.Alteracao;
                }

                // Values are copied as given, so a null CodProdutosGradeTipo or integration code
                // overwrites the stored one.
                catalogodb.CodProdutosECommerce = catalogo.CodProdutosECommerce;
                catalogodb.CodProdutosGradeTipo = catalogo.CodProdutosGradeTipo;
                catalogodb.CodigoCatalogoIntegracao = catalogo.CodigoCatalogoIntegracao;

                // validar entidade
                catalogodb.Validar(tipoValidacao, _db);

                // Marking the entity Modified writes every column on update; an insert only adds
                // the new object.
                if (tipoValidacao == TipoDeValidacao.Alteracao)
                    _db.Entry(catalogodb).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProdutosECommerceCatalogos.Add(catalogodb);

                //persisitir

                if (persisteEntidade)
                    _db.SaveChanges();

                // When persisteEntidade is false, the returned entity is still pending in the
                // context.
                return catalogodb;
            }
            catch (RegraDeNegocioException ex)
            {
                // Throw a new RegraDeNegocio Exception including the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
