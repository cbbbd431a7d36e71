using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.LancamentoCte
{
    public class ExcluirRotinasAutomaticasLancamentoCte
    {
        private readonly DataBaseEntities _db;

        public ExcluirRotinasAutomaticasLancamentoCte(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codLancamentoCte)
        {
            var lancamentoCte = _db.TAB_RotinasAutomaticasLancamentoCte.Find(codLancamentoCte);

            if (lancamentoCte == null)
            {
                throw new RegraDeNegocioException("Rotina sql não encontrada para ser excluída. Verifique!");
            }

            // Validation runs before Remove so that it can reject the deletion while the row is
            // still tracked.
            lancamentoCte.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_RotinasAutomaticasLancamentoCte.Remove(lancamentoCte);

            // The row is committed as deleted before the job is touched. If the job removal
            // throws, the deletion still stands.
            _db.SaveChanges();
                        
            //Antes de buildar o hangfire, verifica se o usuário do SQL foi criado, se não houver o mesmo a aplicação quebra!
            var usuarioHangfire = new UsuarioHangfire(_db);

            // Without the Hangfire SQL user, job removal is skipped silently and no error is
            // raised.
            if (usuarioHangfire.VerificaUsuarioExiste())
            {
                //Apaga o job vinculado ao lançamento CTE via hangfire.
                var jobs = new Jobs(_db);

                jobs.RemoveJobLancamentoCte(codLancamentoCte);
            }
           
        }
    }
}
