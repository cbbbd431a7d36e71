// Members of TAB_Tarefas that the task rules (GravarTarefas) and the Azure DevOps task webhook
// write and read; the map leaves the columns to EF's conventions. The task validates itself before
// it is saved.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Tarefas : EntidadeRN, IEntidade
	{
		public DateTime Data { get; set; }
		public TimeSpan? HoraCriacao { get; set; }
		public int? CodContas { get; set; }
		public int CodUsuarios { get; set; }
		public int? CodUsuariosSolicitante { get; set; }
		public string Titulo { get; set; }
		public string Texto { get; set; }
		public DateTime Previsao { get; set; }
		public DateTime? PrevisaoFim { get; set; }
		public DateTime? Estimativa { get; set; }
		public bool? EmAtendimento { get; set; }
		public bool Concluida { get; set; }
		public DateTime? DataFechamento { get; set; }
		public int? CodUsuarioConfirmacaoCancelamentoReagendamento { get; set; }
		public DateTime? DataConfirmacaoCancelamentoReagendamento { get; set; }
		public string Observacao { get; set; }

		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}

		protected override void ValidarAoIncluir()
		{
			ValidarCampos();
		}

		protected override void ValidarAoAtualizar()
		{
			ValidarCampos();
		}

		/// <summary>
		/// A task needs its type and the user it is assigned to.
		/// </summary>
		private void ValidarCampos()
		{
			if (CodTarefasTipos <= 0)
				_inconformidades.Add(new RegraInvalida("Tipo da tarefa não informado.", nameof(CodTarefasTipos)));
			if (CodUsuarios <= 0)
				_inconformidades.Add(new RegraInvalida("Usuário responsável pela tarefa não informado.", nameof(CodUsuarios)));
		}
	}
}
