/*
 * Deletes integration records of a measurement unit, singly or in a batch, on a context that may
 * be shared with the caller so the deletion can be saved with other changes.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using ModelUnidadesMedidasIntegracoes = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidasIntegracoes;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas
{
	public class ExcluirUnidadeMedidaIntegracoes
	{
		private DataBaseEntities _db;

		public ExcluirUnidadeMedidaIntegracoes(DataBaseEntities db = null)
		{
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public void Excluir(int codUnidadesMedidasIntegracoes, bool persisteEntidade = true)
		{
			ModelUnidadesMedidasIntegracoes moUnidadesMedidasIntegracoes = _db.agrotoxico_TAB_UnidadesMedidasIntegracoes.Find(codUnidadesMedidasIntegracoes);
			if (moUnidadesMedidasIntegracoes == null)
				throw new RegraDeNegocioException("Integração estadual não foi encontrada para realizar a exclusão.");

			moUnidadesMedidasIntegracoes.Validar(Util.TipoDeValidacao.Excluir, _db);
			_db.agrotoxico_TAB_UnidadesMedidasIntegracoes.Remove(moUnidadesMedidasIntegracoes);

			// With persisteEntidade false the removal stays pending in the context until the
			// caller saves.
			if (persisteEntidade)
				_db.SaveChanges();
		}

		public void Excluir(List<int> listCodUnidadesMedidasIntegracoes, bool persisteEntidade = true)
		{
			foreach (int codUnidadesMedidasIntegracoes in listCodUnidadesMedidasIntegracoes)
			{
				// Each item is removed without saving, so the whole batch is committed by one
				// SaveChanges; a missing code throws and nothing is saved here.
				Excluir(codUnidadesMedidasIntegracoes, false);
			}

			if (persisteEntidade)
				_db.SaveChanges();
		}
	}
}
