/*
 * Deletes an XML-sending routine after its own exclusion validation, commits at once, then removes
 * its Hangfire job.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioXmlAcode
{
    public class ExcluirRotinasAutomaticasEnvioXmlAcode
    {
        private DataBaseEntities _db;

        public ExcluirRotinasAutomaticasEnvioXmlAcode(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codRotina)
        {
            var rotina = _db.TAB_RotinasAutomaticasEnvioXmlAcode.Find(codRotina);

            if (rotina == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Rotina não encontrada para ser excluída. Verifique!");

            rotina.Validar(TipoDeValidacao.EXCLUSAO, _db);

            _db.TAB_RotinasAutomaticasEnvioXmlAcode.Remove(rotina);
            _db.SaveChanges();

            // Runs after the row is committed, so the job is removed by codRotina. When no
            // Hangfire user exists, the job is left alone and no warning is raised. An error here
            // does not undo the delete.
            if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                new Jobs(_db).RemoveJobRotinaEnvioXmlAcode(codRotina);
        }
    }
}
