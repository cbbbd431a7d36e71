/*
 * Removes one listing variant after looking it up and validating it under the Exclusao rules. The
 * save happens now or is left to the caller.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante
{
    public class ExcluirAnuncioVariantes
    {
        private DataBaseEntities _db;

        public ExcluirAnuncioVariantes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// excluir uma variante de um anuncio
        /// </summary>
        /// <param name="cod"></param>
        /// <param name="persisteEntidade"></param>
        public void Excluir(int cod, bool persisteEntidade = true)
        {
            // pesquisar anuncio variante
            TAB_ProdutosEcommerceAnunciosVariantes anuncioVariante = new PesquisarAnuncioVariantes(_db).Pesquisar(cod);
            // PesquisarAnuncioVariantes returns null for an unknown Cod, so the check here turns
            // that into a business-rule message.
            if (anuncioVariante == null)
                throw new RegraDeNegocioException("Variante do anuncio do e-commerce não encontrada.");
            // validar
            anuncioVariante.Validar(TipoDeValidacao.Exclusao, _db);
            // excluir
            _db.TAB_ProdutosEcommerceAnunciosVariantes.Remove(anuncioVariante);
            // persisteEntidade defaults to true; with false, the removal waits in the shared
            // context.
            if (persisteEntidade)
                _db.SaveChanges();

        }
    }
}
