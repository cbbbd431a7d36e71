/*
 * Deletes a financial alert routine by loading the row, running its delete validation, removing
 * its de-para rows and then the routine, and saving. Only after the save does it remove the
 * routine's Hangfire job. The send time is read before the removal because the job removal takes
 * the routine code together with that time.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.DePara;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro
{
    public class ExcluirRotinasAutomaticasAlertaFinanceiro
    {
        private DataBaseEntities _db;

        public ExcluirRotinasAutomaticasAlertaFinanceiro(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codConfiguracao)
        {
            var alertaFinanceiro =
                _db.TAB_RotinasAutomaticasAlertaFinanceiro.Find(codConfiguracao);

            // An unknown code fails before anything is changed or saved.
            if (alertaFinanceiro == null)
                throw new RegraDeNegocioException(
                    "Configuração de alerta financeiro não encontrada para ser excluída. Verifique!");

            var horarioEnvioAtual = alertaFinanceiro.HorarioEnvio;

            alertaFinanceiro.Validar(TipoDeValidacao.Exclusao, _db);

            new ExcluirDePara(_db).ExcluirRange(alertaFinanceiro.Cod);
            _db.TAB_RotinasAutomaticasAlertaFinanceiro.Remove(alertaFinanceiro);

            _db.SaveChanges();

            // The job is touched only when the Hangfire user exists; otherwise the row is deleted
            // and no job change is attempted.
            if (new Hangfire.UsuarioHangfire(_db).VerificaUsuarioExiste())
                new Hangfire.Jobs(_db).RemoveJobAlertaFinanceiro(codConfiguracao, horarioEnvioAtual);
        }
    }
}
