/*
 * Loads one measurement unit by primary key and throws a business exception instead of returning
 * null when no row has that code.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using ModelUnidadesMedidas = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidas;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas
{
	public class PesquisarUnidadeMedida
	{
		private DataBaseEntities _db;

		/// <summary>
		/// An injected context lets the returned model stay tracked by the caller's context.
		/// </summary>
		public PesquisarUnidadeMedida(DataBaseEntities db = null)
		{
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public ModelUnidadesMedidas Pesquisar(int cod)
		{
			ModelUnidadesMedidas modelUnidadesMedidas = _db.agrotoxico_TAB_UnidadesMedidas.Find(cod);

			if (modelUnidadesMedidas == null)
				throw new RegraDeNegocioException("Unidade de Medida pesquisado não foi encontrado.");

			return modelUnidadesMedidas;
		}
	}
}
