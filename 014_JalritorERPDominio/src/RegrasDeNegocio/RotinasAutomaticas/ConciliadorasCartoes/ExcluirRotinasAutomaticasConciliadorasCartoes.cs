/*
 * Deletes a card-reconciliation routine and then, if the Hangfire user exists, removes its
 * scheduled job. The row is found, validated for deletion, removed and saved before the job is
 * touched. A failing validation therefore leaves both the row and the job in place.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes
{
    public class ExcluirRotinasAutomaticasConciliadorasCartoes
    {
        private DataBaseEntities _db;

        public ExcluirRotinasAutomaticasConciliadorasCartoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codRotina)
        {
            var rotina = _db.TAB_RotinasAutomaticasConciliadoraCartoes.Find(codRotina);

            // An unknown code stops here with a business-rule exception, before any validation or
            // removal.
            if (rotina == null)
                throw new RegraDeNegocioException("Rotina não encontrada para ser excluída. Verifique!");

            rotina.Validar(TipoDeValidacao.Deletar, _db);

            _db.TAB_RotinasAutomaticasConciliadoraCartoes.Remove(rotina);
            _db.SaveChanges();

            // The job is removed only after SaveChanges succeeds. When no Hangfire user exists,
            // the job step is skipped without any message.
            if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                new Jobs(_db).RemoveJobRotinaConciliadoraCartoes(codRotina);
        }
    }
}
