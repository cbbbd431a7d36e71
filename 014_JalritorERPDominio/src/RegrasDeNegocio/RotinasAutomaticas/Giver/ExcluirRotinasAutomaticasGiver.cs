/*
 * Deletes one Giver automatic routine by key and then removes its scheduled Hangfire job. The
 * schedule expression is read before the row is removed because the job removal needs it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver
{
    public class ExcluirRotinasAutomaticasGiver
    {
        private DataBaseEntities _db;

        #region Construtor
        public ExcluirRotinasAutomaticasGiver(DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new DataBaseEntities();
            }
        }
        #endregion

        #region Excluir
        public void Excluir(int cod)
        {
            TAB_RotinasAutomaticasGiver tabRotinasAutomaticasGiver = _db.TAB_RotinasAutomaticasGiver.Find(cod);

            // A missing key becomes a business-rule exception, so a stale screen selection reports
            // an error instead of doing nothing.
            if (tabRotinasAutomaticasGiver == null)
                throw new RegraDeNegocioException("Configuração de integração Giver não encontrada para ser excluída.");

            var expressaoCrontab = tabRotinasAutomaticasGiver.HorarioEnvio;

            // Validation runs before Remove, while the entity is still attached with its data, and
            // any failure stops the deletion.
            tabRotinasAutomaticasGiver.Validar(Util.TipoDeValidacao.Exclusao, _db);

            _db.TAB_RotinasAutomaticasGiver.Remove(tabRotinasAutomaticasGiver);

            // The row is committed before the job is touched, so a failed save leaves the
            // scheduled job in place.
            _db.SaveChanges();

            // If no Hangfire user exists, the row is still deleted but the job is left unchanged,
            // and no error is raised.
            if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                new Jobs(_db).RemoveJobGiver(cod, expressaoCrontab);
        }
        #endregion
    }
}
