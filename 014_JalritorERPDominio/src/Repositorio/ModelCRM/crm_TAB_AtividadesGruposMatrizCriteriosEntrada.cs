/*
 * Models an input criterion of an activity-group matrix, which owns a set of scale records, and
 * validates it before it is saved. Validar stores the validation mode and database context, then
 * runs the inherited flow. On insert or update its hooks check the description length and that the
 * description is unique within the matrix. On delete they first validate every child scale for
 * deletion and then queue all of them for removal from the context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Escalas;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public class crm_TAB_AtividadesGruposMatrizCriteriosEntrada : EntidadeRN, IEntidade
	{
		public crm_TAB_AtividadesGruposMatrizCriteriosEntrada()
		{
			// Starts the scale collection empty, so a new criterion can be validated or deleted
			// without a null check in the loop that walks it.
			this.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas = new HashSet<crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas>();
		}

		public int Cod { get; set; }
		public int CodAtividadesGruposMatriz { get; set; }
		public string Descricao { get; set; }
		public bool Ativo { get; set; }

		public virtual crm_TAB_AtividadesGruposMatriz crm_TAB_AtividadesGruposMatriz { get; set; }
		public virtual ICollection<crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas> crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas { get; set; }

		public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{

			// Both fields must be set before Validar runs, because the hooks query through _db.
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
			// A scale's delete validation throws if an activity matrix still points at it, so one
			// linked scale aborts the delete before any scale is removed.
			foreach (var escala in this.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas)
			{
				escala.Validar(Util.TipoDeValidacao.Excluir, _db);
			}

			_db.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas.RemoveRange(this.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas);
		}

		private void ValidarCampos()
		{
			if (string.IsNullOrEmpty(this.Descricao))
				_inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatriz>(x => x.Descricao)));
			else if (this.Descricao.Length > 100)
				_inconformidades.Add(new RegraInvalida("Descrição não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatriz>(x => x.Descricao)));
		}

		private void ValidarRegistroDuplicado()
		{
			// Skips the record's own Cod, so updating a criterion without changing its description
			// does not match its own row; only rows of the same matrix count.
			var consulta = from criterios in _db.crm_TAB_AtividadesGruposMatrizCriteriosEntrada.AsNoTracking()
						   where criterios.Cod != this.Cod
						   && criterios.Descricao.Equals(this.Descricao)
						   && criterios.CodAtividadesGruposMatriz == CodAtividadesGruposMatriz
						   select criterios;

			if (consulta.Any())
			{
				_inconformidades.Add(new RegraInvalida(string.Format("Critério já cadastrado para esta matriz.", this.Descricao),
					ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosEntrada>(x => x.Descricao)));
			}
		}
	}
}
