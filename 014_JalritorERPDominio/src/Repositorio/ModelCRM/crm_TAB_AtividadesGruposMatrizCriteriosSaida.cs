/*
 * Models an output criterion of an activity-group matrix: an inclusive weight range mapped to a
 * priority. On insert and update the validation collects problems for an inverted range, an upper
 * bound above the matrix's total scale weight, a range overlapping another range of the same
 * matrix, a missing priority, and a priority already used in the matrix. Delete and cancel check
 * nothing. Validar must receive the context first, because every check after the first one queries
 * it.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Escalas;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public class crm_TAB_AtividadesGruposMatrizCriteriosSaida : EntidadeRN, IEntidade
	{
		/// <summary>
		/// The key is produced by the database on insert.
		/// </summary>
		[DatabaseGenerated(DatabaseGeneratedOption.Identity)]
		public int Cod { get; set; }
		public int CodAtividadesGruposMatriz { get; set; }
		public int CodAtividadesPrioridades { get; set; }
		public int ValorInicialFaixaPeso { get; set; }
		public int ValorFinalFaixaPeso { get; set; }

		public virtual crm_TAB_AtividadesGruposMatriz crm_TAB_AtividadesGruposMatriz { get; set; }
		public virtual crm_TAB_AtividadesPrioridades crm_TAB_AtividadesPrioridades { get; set; }

		public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}

		protected override void ValidarAoIncluir()
		{
			ValidarCampos();
			ValidarRegistroDuplicado();
		}

		protected override void ValidarAoAtualizar()
		{
			ValidarCampos();
			ValidarRegistroDuplicado();
		}

		protected override void ValidarAoCancelar()
		{
		}

		protected override void ValidarAoExcluir()
		{
		}

		private void ValidarCampos()
		{
			// An inverted range is reported twice, once against each bound, so both fields are
			// flagged.
			if (ValorInicialFaixaPeso > ValorFinalFaixaPeso)
			{
				_inconformidades.Add(new RegraInvalida("",Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosSaida>(x => x.ValorFinalFaixaPeso)));
				_inconformidades.Add(new RegraInvalida(string.Format("O Valor Inicial da faixa de peso não pode ser superior ao Valor Final", ValorInicialFaixaPeso),
					Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosSaida>(x => x.ValorInicialFaixaPeso)));
			}

			// The upper bound is compared with the weight total ConsultarEscalas returns for this
			// matrix; for example, with a total of 20, a range ending at 21 is reported.
			var pesoTotalEscalas = new ConsultarEscalas(_db).RetornarPesoTotal(CodAtividadesGruposMatriz);
			if(ValorFinalFaixaPeso > pesoTotalEscalas)
				_inconformidades.Add(new RegraInvalida("Valor final da faixa de peso superior ao maximo configurado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosSaida>(x => x.ValorFinalFaixaPeso)));
			
			// Two inclusive ranges overlap when each starts no later than the other ends. A new 5
			// to 10 conflicts with a stored 8 to 15 but not with a stored 11 to 15, and ranges
			// that only share an endpoint such as 10 also conflict. Only the first conflicting
			// range is fetched, joined to its priority so the message can name it.
			var faixaJalancada = (
									from criterios in _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.AsNoTracking()
									join prioridades in _db.crm_TAB_AtividadesPrioridades
									on criterios.CodAtividadesPrioridades equals prioridades.Cod
									where
									Cod != criterios.Cod
									&& CodAtividadesGruposMatriz == criterios.CodAtividadesGruposMatriz
									&& ValorInicialFaixaPeso <= criterios.ValorFinalFaixaPeso
									&& ValorFinalFaixaPeso >= criterios.ValorInicialFaixaPeso
									select new { ValorInicialFaixaPeso = criterios.ValorInicialFaixaPeso, ValorFinalFaixaPeso = criterios.ValorFinalFaixaPeso, Descricao = prioridades.Descricao })
								 .FirstOrDefault();
			if (faixaJalancada != null)
				_inconformidades.Add(new RegraInvalida(string.Format("A Faixa de Peso informada conflita com uma Faixa de Peso já cadastrada [De {0} a {1} - {2}]", faixaJalancada.ValorInicialFaixaPeso, faixaJalancada.ValorFinalFaixaPeso, faixaJalancada.Descricao, ValorInicialFaixaPeso), Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosSaida>(x => x.ValorInicialFaixaPeso)));

			// A code of 0 is read as no priority chosen.
			if(Evvavex.Util.ConversorHelper.Int(CodAtividadesPrioridades) == 0)
				_inconformidades.Add(new RegraInvalida("Prioridade não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosSaida>(x => x.CodAtividadesPrioridades)));
		}

		private void ValidarRegistroDuplicado()
		{
			// Each priority may appear only once per matrix, ignoring the record's own Cod on
			// update.
			var consulta = from criterios in _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.AsNoTracking()
						   where criterios.Cod != Cod
						   && criterios.CodAtividadesPrioridades == CodAtividadesPrioridades
						   && criterios.CodAtividadesGruposMatriz == CodAtividadesGruposMatriz
						   select criterios;

			if (consulta.Any())
			{
				_inconformidades.Add(new RegraInvalida(string.Format("Prioridade já cadastrada para este critério.", CodAtividadesPrioridades),
					Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosSaida>(x => x.CodAtividadesPrioridades)));
			}
		}

	}
}
