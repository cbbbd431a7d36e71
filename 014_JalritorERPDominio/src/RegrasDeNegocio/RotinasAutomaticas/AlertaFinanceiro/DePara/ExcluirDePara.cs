/*
 * Deletes rows from TAB_RotinasAutomaticasAlertaFinanceiroDePara through the DataBaseEntities
 * context, either one row looked up by its key or every row whose
 * CodRotinasAutomaticasAlertaFinanceiro matches a given value, with SaveChanges called after each
 * removal.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.DePara
{
    public class ExcluirDePara
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// Without an injected context, the instance creates its own and keeps it for all later
        /// calls.
        /// </summary>
        public ExcluirDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codAlertaFinanceiroDePara)
        {
            var dePara = _db.TAB_RotinasAutomaticasAlertaFinanceiroDePara
                .Find(codAlertaFinanceiroDePara);

            _db.TAB_RotinasAutomaticasAlertaFinanceiroDePara.Remove(dePara);
            _db.SaveChanges();
        }

        public void ExcluirRange(int codRotinasAutomaticas)
        {
            var lstDePara = _db.TAB_RotinasAutomaticasAlertaFinanceiroDePara
                .Where(x => x.CodRotinasAutomaticasAlertaFinanceiro == codRotinasAutomaticas)
                .ToList();

            // When no rows match, the method neither removes nor saves anything.
            if (lstDePara.Any())
            {
                _db.TAB_RotinasAutomaticasAlertaFinanceiroDePara.RemoveRange(lstDePara);
                _db.SaveChanges();
            }
        }
    }
}
