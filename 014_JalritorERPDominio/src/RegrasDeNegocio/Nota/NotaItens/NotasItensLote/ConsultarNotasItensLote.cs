/*
 * Read-only query that totals the lot quantities recorded for one note item, reading the import
 * quantity instead when importing.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens.NotasItensLote
{
    public class ConsultarNotasItensLote
    {
        private DataBaseEntities _db;

        public ConsultarNotasItensLote(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }
        
        /// <summary>
        /// Retorna a soma das quantidades dos lotes do item da nota.
        /// </summary>
        public decimal TotalAdicionado(int codNotasItens, bool importacao = false)
        {
            // With lots of 2 and 3.5 the result is 5.5. DefaultIfEmpty makes an item with no lots
            // sum to 0, and a null QuantidadeImportar counts as 0.
            return _db.TAB_NotasItensLote
                .AsNoTracking()
                .Where(itl => itl.CodNotasItens == codNotasItens)
                .Select(itl => importacao ? (itl.QuantidadeImportar ?? 0) : itl.Quantidade)
                .DefaultIfEmpty()
                .Sum();
        }
    }
}
