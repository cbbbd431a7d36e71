/*
 * Deletes a measurement unit together with all its integration records, committing both in one
 * SaveChanges on the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using ModelUnidadesMedidas = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidas;
using ModelUnidadesMedidasIntegracoes = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidasIntegracoes;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas
{
	public class ExcluirUnidadesMedidas
	{
		private DataBaseEntities _db;

		public ExcluirUnidadesMedidas(DataBaseEntities db = null)
		{
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public void Excluir(int codUnidadeMedida)
		{
			ModelUnidadesMedidas modelUnidadesMedidas = _db.agrotoxico_TAB_UnidadesMedidas.Find(codUnidadeMedida);
			if (modelUnidadesMedidas == null)
				throw new RegraDeNegocioException("Unidade de Medida não foi encontrada para realizar a exclusão.");

			// Validation runs before anything is removed, so a rejected deletion leaves the
			// integrations untouched.
			modelUnidadesMedidas.Validar(Util.TipoDeValidacao.Excluir, _db);

			//EXCLUI INTEGRAÇÃO DA UNIDADE DE MEDIDA
			var modelIntegracao = _db.agrotoxico_TAB_UnidadesMedidasIntegracoes
				.Where(integ => integ.CodUnidadesMedidas == codUnidadeMedida)
				.Select(integ => integ.Cod)
				.ToList();

			// Only codes are loaded. The integration deleter is given this context and told not to
			// save, so its removals are committed with the unit below.
			if (modelIntegracao.Count() > 0)
				new ExcluirUnidadeMedidaIntegracoes(_db).Excluir(modelIntegracao, false);

			_db.agrotoxico_TAB_UnidadesMedidas.Remove(modelUnidadesMedidas);

			_db.SaveChanges();
		}
	}
}
