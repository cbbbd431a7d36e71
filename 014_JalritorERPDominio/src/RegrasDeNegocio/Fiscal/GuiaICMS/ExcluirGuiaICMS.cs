/*
 * Deletes a guide together with what hangs off it. First it marks every linked document for
 * removal through ExcluirGuiaICMSDocumentos without saving. Then, if a financial title is linked,
 * it refuses when that title has any payment and otherwise deletes the title through
 * ExcluirTitulos. Finally it removes the guide. All of this runs on one shared context, so a
 * single SaveChanges at the end can commit it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS
{
    public class ExcluirGuiaICMS
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in is shared, so these removals join the caller's pending changes.
        /// Without one, a new context is created.
        /// </summary>
        public ExcluirGuiaICMS(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codGuia, bool persisteEntidade = true)
        {
            var entidade = _db.TAB_ICMGuias.Find(codGuia);
            if (entidade == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Guia não foi encontrada para realizar a exclusão.");

            entidade.Validar(Util.TipoDeValidacao.Remocao, _db);

            var listaDocumentos = _db.TAB_ICMGuiasDocumentos.Where(doc => doc.CodICMGuias == codGuia).Select(doc => doc.Cod).ToList();
            // persisteEntidade false keeps the document removals pending, so they are committed
            // together with the guide.
            if (listaDocumentos.Count() > 0)
                new ExcluirGuiaICMSDocumentos(_db).Excluir(listaDocumentos, false);

            // With a nullable int, a null CodFinanceiroTitulos compares as false here. A guide
            // without a title skips the whole block.
            if (entidade.CodFinanceiroTitulos > 0)
            {
                var entidadeTitulo = _db.TAB_FinanceiroTitulos.Find(entidade.CodFinanceiroTitulos);

                if (entidadeTitulo != null)
                {
                    var listaPagamentos = _db.TAB_FinanceiroTitulosPagamentos.Where(pag => pag.CodFinanceiroTitulos == entidadeTitulo.Cod).Select(pag => pag.Cod).ToList();
                    // Any payment row, whether a partial payment or full settlement, blocks
                    // deletion. The throw leaves this method before its SaveChanges, so nothing is
                    // committed here.
                    if (listaPagamentos.Count() > 0)
                        throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Não foi possível excluir a guia pois o título " + entidadeTitulo.Numero + " possui baixas parciais ou está quitado. Para realizar a exclusão da Guia é necessário realizar a exclusão da(s) baixa(s).");

                    new Financeiro.Titulos.ExcluirTitulos(_db).Excluir(entidadeTitulo.Cod, persisteEntidade);
                }
            }

            _db.TAB_ICMGuias.Remove(entidade);

            // With false, the caller must call SaveChanges on the shared context for the removals
            // to take effect.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
