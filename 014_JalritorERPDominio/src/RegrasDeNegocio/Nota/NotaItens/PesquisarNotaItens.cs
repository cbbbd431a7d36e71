/*
 * Looks up one invoice item by key in a given context or a new one, and turns a missing row into a
 * business-rule error instead of a null result.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens
{
    public class PesquisarNotaItens
    {
        private DataBaseEntities _db;

        public PesquisarNotaItens(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_NotasItens Pesquisar(int cod)
        {
            var notaItem = _db.TAB_NotasItens.Find(cod);
            if (notaItem == null)
                throw new RegraDeNegocioException(string.Format("Item da Nota Fiscal não encontrado!"));
            return notaItem;
        }
    }
}
