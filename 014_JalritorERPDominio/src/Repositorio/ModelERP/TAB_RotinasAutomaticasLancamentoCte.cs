/*
 * Maps the settings of an automatic CT-e posting routine: an employee key, due days, a crontab
 * expression, an integer apportionment mode, a chart-of-accounts key and an operation-nature key.
 * Navigation properties exist for the last two keys. Validar runs the base validation, and its
 * context may be omitted.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RotinasAutomaticasLancamentoCte : EntidadeRN
	{
		public int Cod { get; set; }
		public int CodFuncionario { get; set; }
		public int DiasVencimento { get; set; }
		public string ExpressaoCrontab { get; set; }
		public int FormaRateioCTE { get; set; }
		public int CodPlanoContas { get; set; }
		public int CodNaturezaOperacao { get; set; }

		public virtual TAB_ContabilidadePlanoContas TAB_ContabilidadePlanoContas { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db = null)
		{
			// Set before the parameterless Validar runs, since it reads them; an omitted db leaves
			// _db null.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
