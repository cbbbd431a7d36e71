using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca
{
    public class ExcluirTitulosCobranca
    {
        private DataBaseEntities _db;

        public ExcluirTitulosCobranca(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Removes the collection notes with the given codes; codes with no row are skipped. With
        /// persisteEntidade false the removal waits for the caller's SaveChanges.
        /// </summary>
        public void Excluir(List<int> codigos, bool persisteEntidade = true)
        {
            var cobrancas = _db.TAB_FinanceiroTitulosCobranca.Where(cob => codigos.Contains(cob.Cod)).ToList();

            _db.TAB_FinanceiroTitulosCobranca.RemoveRange(cobrancas);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
