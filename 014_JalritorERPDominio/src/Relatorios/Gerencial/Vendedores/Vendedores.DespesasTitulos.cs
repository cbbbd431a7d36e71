/*
 * Sums title values per salesperson for the salespeople report, counting titles whose
 * chart-of-accounts expense type is selected, issued within the filter dates and belonging to a
 * selected company. The grouped totals are then narrowed by the user's employee visibility
 * permission and by the selected managers before being stored in dadosDespesasTitulos.
 */
using Evvavex.Util;
using Microsoft.Reporting.WebForms;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using System;
using System.Linq;
using System.Linq.Dynamic;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using LinqKit;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores {
	public partial class Vendedores {

		#region Funcoes

		private void GerarDespesasTitulos() {
			var consultaDespesasTitulos =
						(from tit in db.TAB_FinanceiroTitulos
						 join pc in db.TAB_ContabilidadePlanoContas on tit.CodPlanoContas equals pc.Cod
						 where (tiposDespesa.Contains(pc.TipoDespesa) && tit.DataEmissao >= filtros.DataInicial && tit.DataEmissao <= filtros.DataFinal && filtros.CodEmpresas.Contains(tit.CodEmpresas ?? 0))
						 select tit
							 into g
							 group g by new
							 {
								 g.CodVendedores
							 } into g
							 select new MV_Despesas {
								 // Titles with no salesperson fall into one group reported under
								 // code 0.
								 CodFuncionarios = g.Key.CodVendedores ?? 0,
								 Despesas = (g.Sum(x => x.Valor) ?? 0.00m)
							 }).AsExpandable();

			#region Funcionarios

			// Starting from True lets every group through when neither a permission rule nor a
			// manager filter applies.
			var expressionFuncionarios = PredicateBuilder.True<MV_Despesas>();
			if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados) {
				expressionFuncionarios = expressionFuncionarios.And(x => PermissaoFuncionarios.CodFuncionarios.Contains(x.CodFuncionarios));
			} else if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios) {
				expressionFuncionarios = expressionFuncionarios.And(x => !PermissaoFuncionarios.CodFuncionarios.Contains(x.CodFuncionarios));
			}

			if (this.filtros.CodGerentes.Count > 0) {
				var expGerente = expressionFuncionarios;

				// Keeps a salesperson only when an employee row with that Cod has a manager in
				// CodGerentes; a null manager counts as 0.
				expressionFuncionarios = expGerente.And(x => (
					from y in db.TAB_Funcionarios
					where (filtros.CodGerentes.Contains(y.CodFuncionarios ?? 0) && x.CodFuncionarios == y.Cod)
					select y
				).Any());
			}
			consultaDespesasTitulos = consultaDespesasTitulos.Where(expressionFuncionarios);
			#endregion Funcionarios

			dadosDespesasTitulos = consultaDespesasTitulos.ToList();
		}

		#endregion Funcoes
	}
}
