/*
 * Removes rule-product fiscal category rows by row key, one key or a list. Each call finds the
 * row, throws RegraDeNegocioException if it is missing, validates the deletion, then marks the row
 * removed. SaveChanges runs only when persisteEntidade is true. The list form defers every save to
 * a single call at the end.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal
{
    public class ExcluirRegrasPisCofinsProdutosCategoriaFiscal
    {
        private DataBaseEntities _db;

        public ExcluirRegrasPisCofinsProdutosCategoriaFiscal(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int codRegrasPisCofinsProdutosCategoriaFiscal, bool persisteEntidade = true)
        {
            var TAB_RegrasPisCofinsProdutosCategoriaFiscal = _db.TAB_RegrasPisCofinsProdutosCategoriaFiscal.Find(codRegrasPisCofinsProdutosCategoriaFiscal);

            if (TAB_RegrasPisCofinsProdutosCategoriaFiscal == null)
                throw new RegraDeNegocioException("Não foi possível remover, categoria físcal do produto não encontrada");

            // Validation happens before Remove, so a rejected deletion leaves this row untouched
            // in the context.
            TAB_RegrasPisCofinsProdutosCategoriaFiscal.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_RegrasPisCofinsProdutosCategoriaFiscal.Remove(TAB_RegrasPisCofinsProdutosCategoriaFiscal);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// An empty list removes nothing, but with persisteEntidade true SaveChanges still commits
        /// anything else pending in the shared context.
        /// </summary>
        public void Excluir(List<int> codRegrasPisCofinsProdutosCategoriaFiscal, bool persisteEntidade = true)
        {
            foreach (var item in codRegrasPisCofinsProdutosCategoriaFiscal)
            {
                // False keeps each removal unsaved so the list commits together. If one key fails,
                // the loop stops and earlier removals remain pending, not saved.
                Excluir(item, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
