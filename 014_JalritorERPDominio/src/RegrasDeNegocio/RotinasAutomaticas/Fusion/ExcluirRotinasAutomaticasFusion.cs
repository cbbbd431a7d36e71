/*
 * Deletes one Fusion routine by code. It loads the record, runs its delete validation, then
 * removes and saves it. Afterwards it removes the matching Hangfire job, but only when
 * UsuarioHangfire reports that the user exists.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion
{
    public class ExcluirRotinasAutomaticasFusion
    {
        private DataBaseEntities _db;

        public ExcluirRotinasAutomaticasFusion(DataBaseEntities db = null)
        {
            if (db != null) this._db = db;
            else this._db = new DataBaseEntities();
        }

        public void Excluir(int cod)
        {
            TAB_RotinasAutomaticasFusion rotinasAutomaticasFusion = this._db.TAB_RotinasAutomaticasFusion.Find(cod);

            // A missing code raises a business error before any change is made.
            if (rotinasAutomaticasFusion == null)
                throw new RegraDeNegocioException("Configuração de integração Fusion não encontrada para ser excluída.");

            rotinasAutomaticasFusion.Validar(Jalritor.Util.TipoDeValidacao.Excluir, this._db);

            this._db.TAB_RotinasAutomaticasFusion.Remove(rotinasAutomaticasFusion);
            this._db.SaveChanges();

            // Job removal runs after SaveChanges, so if it throws, the row is already deleted.
            if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                new Jobs(_db).RemoveJobFusion(cod);
        }
    }
}
