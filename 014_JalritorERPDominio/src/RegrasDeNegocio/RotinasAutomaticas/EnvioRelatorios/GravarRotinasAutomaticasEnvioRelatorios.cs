/*
 * Creates or updates a report-sending routine from its form view model, replaces its filter
 * parameter values, and then keeps its Hangfire job in step. All the work goes through one
 * context, so with persisteEntidade true a single SaveChanges commits the routine and its
 * parameters together. Hangfire work happens only after that save. Problems there are reported as
 * warning exceptions, even though the data is already stored.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.EnvioRelatoriosFiltrosParametros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios
{
	public class GravarRotinasAutomaticasEnvioRelatorios
	{
		public DataBaseEntities _db { get; set; }

		public GravarRotinasAutomaticasEnvioRelatorios(DataBaseEntities db = null)
		{
			if (db == null)
			{
				_db = new DataBaseEntities();
			}
			else
			{
				_db = db;
			}
		}

		public void Gravar(MV_EnvioRelatorios mvEnvioRelatorios, List<MV_ProdutosCRMGridView> produtosCRM, List<MV_CentrosCustoGridView> centrosDeCusto, bool persisteEntidade = true)
		{
			TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios;
			TipoDeValidacao tipoDeEvento;
			// This stays empty for a new routine, so the later comparison treats any expression
			// other than the empty string as changed.
			string expressaoCrontabOriginal = string.Empty;

			// A Cod above zero means the row already exists: it is loaded by key and validated as
			// an edit. Otherwise a new entity is created and validated as a create.
			if (mvEnvioRelatorios.Cod > 0)
			{
				tabRotinasAutomaticasEnvioRelatorios = _db.TAB_RotinasAutomaticasEnvioRelatorios.Find(mvEnvioRelatorios.Cod);
				tipoDeEvento = TipoDeValidacao.Edit;
				expressaoCrontabOriginal = tabRotinasAutomaticasEnvioRelatorios.ExpressaoCrontab;
			}
			else
			{
				tabRotinasAutomaticasEnvioRelatorios = new TAB_RotinasAutomaticasEnvioRelatorios();
				tipoDeEvento = TipoDeValidacao.Create;
			}

			tabRotinasAutomaticasEnvioRelatorios.Descricao = mvEnvioRelatorios.Descricao;
			tabRotinasAutomaticasEnvioRelatorios.TituloEmail = mvEnvioRelatorios.TituloEmail;
			tabRotinasAutomaticasEnvioRelatorios.TextoEmail = mvEnvioRelatorios.TextoEmail;
			tabRotinasAutomaticasEnvioRelatorios.Destinatarios = mvEnvioRelatorios.Destinatarios;
			tabRotinasAutomaticasEnvioRelatorios.ExpressaoCrontab = mvEnvioRelatorios.ExpressaoCrontab;
			tabRotinasAutomaticasEnvioRelatorios.CodGeradorArquivos = mvEnvioRelatorios.CodGeradorArquivos;
			tabRotinasAutomaticasEnvioRelatorios.NaoEnviarAvisoFalha = mvEnvioRelatorios.NaoEnviarAvisoFalha;
			tabRotinasAutomaticasEnvioRelatorios.EnviarEmailFalha = mvEnvioRelatorios.EnviarEmailFalha;
			tabRotinasAutomaticasEnvioRelatorios.EnviarMensagemFalha = mvEnvioRelatorios.EnviarMensagemFalha;
			tabRotinasAutomaticasEnvioRelatorios.EmailFalha = mvEnvioRelatorios.EmailFalha;
			tabRotinasAutomaticasEnvioRelatorios.CodUsuariosMensagemFalha = mvEnvioRelatorios.CodUsuariosMensagemFalha;
			tabRotinasAutomaticasEnvioRelatorios.Validar(tipoDeEvento, _db);

			List<MV_FiltrosParametrosPersonalizados> mvFiltrosParametrosPersonalizados = new List<MV_FiltrosParametrosPersonalizados>();

			// Each ListView item is converted into a filter parameter view model, with the CRM
			// product and cost centre lists passed through to the conversion.
			foreach (var item in mvEnvioRelatorios.ListaFiltrosParametros.Items)
			{
				mvFiltrosParametrosPersonalizados.Add(new FiltrosParametrosPersonalizados(_db).RetornaCamposListView(mvEnvioRelatorios.ListaFiltrosParametros, item, produtosCRM, centrosDeCusto, true, false));
			}

			// Passing false leaves the filter parameter changes pending, so they are saved
			// together with the routine below.
			new GravarEnvioRelatoriosFiltrosParametros(_db).Gravar(mvFiltrosParametrosPersonalizados, tabRotinasAutomaticasEnvioRelatorios, false);

			// A routine loaded by Find is already tracked, and setting its state to Modified makes
			// EF write every column. A new routine is added to the set instead.
			if (tipoDeEvento == TipoDeValidacao.Edit)
				_db.Entry(tabRotinasAutomaticasEnvioRelatorios).State = EntityState.Modified;
			else
				_db.TAB_RotinasAutomaticasEnvioRelatorios.Add(tabRotinasAutomaticasEnvioRelatorios);

			if (persisteEntidade == true)
			{
				_db.SaveChanges();

				bool usuarioJaCriadoHangFire = new UsuarioHangfire(_db).VerificaUsuarioExiste();

				if (usuarioJaCriadoHangFire)
				{
					// If the cron expression differs from the one loaded before the edit, the old
					// job is removed before CreateUpdateEnvioRelatorios registers it again. If the
					// expression is unchanged, the job is only updated.
					if (!string.Equals(tabRotinasAutomaticasEnvioRelatorios.ExpressaoCrontab, expressaoCrontabOriginal))
						new Jobs(_db).RemoveJobRotinasAutomaticasEnvioRelatorios(tabRotinasAutomaticasEnvioRelatorios.Cod);

					try
					{
						new Jobs(_db).CreateUpdateEnvioRelatorios(tabRotinasAutomaticasEnvioRelatorios.Cod);
					}
					catch (RegraDeNegocioException ex)
					{
						// The job error is rethrown as a warning with its message appended,
						// because the routine is already saved.
						throw new RegraDeNegocioException("Configuração de Envio de relatorios gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do Hangfire. " + ex.Message).asWarning();
					}
				}
				else
				{
					// Without the Hangfire user no job is created, and the caller gets a warning
					// even though the save succeeded.
					throw new RegraDeNegocioException("Configuração de Envio de relatorios gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do Hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();

				}
			}
		}
	}
}
