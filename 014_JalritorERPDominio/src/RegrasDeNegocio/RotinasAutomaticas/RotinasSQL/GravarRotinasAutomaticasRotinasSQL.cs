/*
 * Inserts or updates an SQL routine and, when persisted, recreates or updates its Hangfire job.
 * Unlike the Botrix save, the update is chosen by Cod above zero. A job problem after saving is
 * thrown as a warning exception instead of being stored, so the caller gets no entity even though
 * the row is saved.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL {
	public class GravarRotinasAutomaticasRotinasSQL {

		private DataBaseEntities _db;

		public GravarRotinasAutomaticasRotinasSQL(Repositorio.DataBaseEntities db = null) {
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public TAB_RotinasAutomaticasRotinasSQL Gravar(RotinasAutomaticasRotinasSQL rotinasSQL, bool persisteEntidade) {
			try {
                TAB_RotinasAutomaticasRotinasSQL entidade;
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;
                // Stays empty on insert, so any non-empty crontab counts as changed below and
                // leads to a job removal before the job is created.
                string expressaoCrontabAnterior = string.Empty;
                if (rotinasSQL.Cod > 0) {
					tipoDeValidacao = TipoDeValidacao.Editar;
					entidade = _db.TAB_RotinasAutomaticasRotinasSQL.Find(rotinasSQL.Cod);
                    if (entidade == null) throw new RegraDeNegocioException("Rotina SQL não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    expressaoCrontabAnterior = entidade.ExpressaoCrontab;
                } else {
					entidade = new TAB_RotinasAutomaticasRotinasSQL();
				}
				entidade.Descricao = rotinasSQL.Descricao;
				entidade.ExpressaoCrontab = rotinasSQL.ExpressaoCrontab;
				entidade.SQLExecutar = rotinasSQL.SQLExecutar;
                entidade.EmailFalha = rotinasSQL.EmailFalha;
                entidade.EnviarEmailFalha = rotinasSQL.EnviarEmailFalha;
                entidade.EnviarMensagemFalha = rotinasSQL.EnviarMensagemFalha;
                entidade.NaoEnviarAvisoFalha = rotinasSQL.NaoEnviarAvisoFalha;
                entidade.CodUsuariosMensagemFalha = rotinasSQL.CodUsuariosMensagemFalha;
				entidade.Validar(tipoDeValidacao, _db);

                // Repeats the Cod test from above, so an existing row is marked Modified and a new
                // one is added.
                if (rotinasSQL.Cod > 0) _db.Entry(entidade).State = EntityState.Modified; 
				else _db.TAB_RotinasAutomaticasRotinasSQL.Add(entidade);
                if (persisteEntidade) {
					// Saving before the job calls gives a new routine its code, which the jobs are
					// keyed on.
					_db.SaveChanges();

					if (new UsuarioHangfire(_db).VerificaUsuarioExiste()) {
                        // A changed schedule removes the old job first. This removal is outside
                        // the inner try, so its business error goes to the outer catch.
                        if (!string.Equals(entidade.ExpressaoCrontab, expressaoCrontabAnterior)) new Jobs(_db).RemoveJobRotinaSQL(entidade.Cod);
                        try {
							new Jobs(_db).CreateUpdateJobRotinaSQL(entidade.Cod);
						} catch (RegraDeNegocioException regraDeNegocioException) {
							throw new RegraDeNegocioException("Configuração de rotina sql gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire. " + regraDeNegocioException.Message).asWarning();
						}
					} else throw new RegraDeNegocioException("Configuração de rotina sql gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
				}
                return entidade;
            } catch (RegraDeNegocioException regraDeNegocioException) {
                // The warning exceptions thrown above also pass through this catch and are
                // rethrown with the same message.
                throw new RegraDeNegocioException(regraDeNegocioException.Message, regraDeNegocioException);
            }
		}

	}
}
