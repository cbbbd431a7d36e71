/*
 * Either flags a listing as deleted or removes its row. Each path validates under its own rule set
 * first, and the change is saved unless the caller defers it.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios
{
    public class ExcluirAnuncios
    {
        private DataBaseEntities _db;

        public ExcluirAnuncios(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// exclui um anuncio do banco de dados
        /// </summary>
        /// <param name="cod"></param>
        /// <param name="marcarExclusao"></param>
        public void Excluir(int cod, bool marcarExclusao, bool persisteEntidade = true)
        {
            TAB_ProdutosEcommerceAnuncios anuncio = _db.TAB_ProdutosEcommerceAnuncios.Find(cod);
            // When marcarExclusao is true the row stays and only its Excluir flag is set,
            // validated as an Alteracao. Otherwise the row is validated as an Exclusao and then
            // removed.
            if (marcarExclusao)
            {
                anuncio.Excluir = true;
                // Marking the whole entry Modified makes the update write every column, not only
                // Excluir.
                _db.Entry(anuncio).State = System.Data.Entity.EntityState.Modified;
                // validar a entidade
                anuncio.Validar(TipoDeValidacao.Alteracao, _db);
            }
            else
            {
                // validar a entidade
                anuncio.Validar(TipoDeValidacao.Exclusao, _db);

                _db.TAB_ProdutosEcommerceAnuncios.Remove(anuncio);
            }
            // persisteEntidade defaults to true; pass false to leave the change pending in a
            // shared context.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
