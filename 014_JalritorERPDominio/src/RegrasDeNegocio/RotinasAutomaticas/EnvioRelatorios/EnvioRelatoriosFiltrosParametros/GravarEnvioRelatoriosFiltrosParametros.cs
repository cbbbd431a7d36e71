/*
 * Replaces the whole set of filter parameter values stored for one report-sending routine.
 * Existing rows are marked removed, new rows are built from the view models and added, and a
 * single SaveChanges commits both when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.Util;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.EnvioRelatoriosFiltrosParametros
{
	public class GravarEnvioRelatoriosFiltrosParametros
	{
		public DataBaseEntities _db { get; set; }

		public GravarEnvioRelatoriosFiltrosParametros(DataBaseEntities db = null)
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

		public void Gravar(List<MV_FiltrosParametrosPersonalizados> mvEnvioRelatoriosCampos, TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios, bool persisteEntidade = true)
		{
			// The old values are removed on this context without saving, so they go with the
			// same SaveChanges as the new ones.
			new ExcluirEnvioRelatoriosFiltrosParametros(_db).Excluir(tabRotinasAutomaticasEnvioRelatorios.Cod, false);

			List<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros> tabEnvioRelatoriosCampos = new List<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros>();
			TipoDeValidacao tipoDeEvento = TipoDeValidacao.Create;

			// Each view model becomes one row keyed by the routine's Cod, so an empty list leaves
			// the routine with no filter parameters after the save.
			foreach (var mvEnvioRelatoriosCampo in mvEnvioRelatoriosCampos)
			{
				tabEnvioRelatoriosCampos.Add(new TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros()
				{
					CodFiltrosParametrosPersonalizados = mvEnvioRelatoriosCampo.CodFiltrosParametrosPersonalizados,
					CodRotinasAutomaticasEnvioRelatorios = tabRotinasAutomaticasEnvioRelatorios.Cod,
					Valor = mvEnvioRelatoriosCampo.Valor
				});
			}

			// Every row is validated as a create before any row is added, so a rejected value
			// leaves none of the new rows on the context.
			tabEnvioRelatoriosCampos.ForEach(x => x.Validar(tipoDeEvento, _db));
			_db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.AddRange(tabEnvioRelatoriosCampos);

			if (persisteEntidade == true)
				_db.SaveChanges();
		}
	}
}
