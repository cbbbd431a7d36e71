/*
 * Deletes one prescription and its diagnostic rows in the same unit of work, after a delete
 * validation.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita
{
    public class ExcluirReceita
    {
        private DataBaseEntities _db;

        public ExcluirReceita(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// An unknown cod throws before anything is removed.
        /// </summary>
        public void Excluir(int cod, bool persisteEntidade = true)
        {
            var agrotoxico_TAB_Receita = _db.agrotoxico_TAB_Receita.Find(cod);
            if (agrotoxico_TAB_Receita == null)
                throw new RegraDeNegocioException("Receita não foi encontrada para realizar a exclusão.");

            agrotoxico_TAB_Receita.Validar(TipoDeValidacao.Delete, _db);

            // Children are removed before the parent in the same context, so one SaveChanges
            // deletes both; a prescription with no diagnostics removes only the parent.
            _db.agrotoxico_TAB_ReceitaDiagnosticos.RemoveRange(agrotoxico_TAB_Receita.agrotoxico_TAB_ReceitaDiagnosticos);
            _db.agrotoxico_TAB_Receita.Remove(agrotoxico_TAB_Receita);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
