/*
 * Deletes project stages together with their forecast-change records. All removals are queued in
 * the shared context and committed in one SaveChanges unless the caller defers it.
 */
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Etapas;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{

    public class ExcluirProjetosEtapas
    {
		//construtor
		private DataBaseEntities _db;
		public ExcluirProjetosEtapas(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

		public void Excluir(int codProjetosEtapas, bool persisteEntidade = true)
		{
            crm_TAB_ProjetosEtapas _entidade = _db.crm_TAB_ProjetosEtapas.Find(codProjetosEtapas);
            // Dependent forecast-change rows are queued for removal first, without saving, so they
            // are committed together with the stage itself.
            List<int> listaCodEtapasPrevisao = _db.crm_TAB_ProjetosEtapasAlteracoesPrevisao.Where(etp => etp.CodProjetosEtapas == codProjetosEtapas).Select(etp => etp.Cod).ToList();
            if (listaCodEtapasPrevisao.Count() > 0) new ExcluirAlteracaoPrevisaoProjetosEtapas(_db).Excluir(listaCodEtapasPrevisao, false);

			// Nothing is saved when the stage is missing, because the exception is thrown before
			// any SaveChanges.
			if (_entidade == null) throw new RegraDeNegocioException("Etapa não foi encontrada para realizar a exclusão.");

			#region Validação
			_entidade.Validar(TipoDeValidacao.Delete, _db);
			#endregion Validação

            _db.crm_TAB_ProjetosEtapas.Remove(_entidade);

            if (persisteEntidade)
                _db.SaveChanges();
		}

        /// <summary>
        /// Each stage is removed with saving deferred, then one SaveChanges commits them all; with
        /// persisteEntidade false, the caller must save the context.
        /// </summary>
        public void Excluir(List<int> codProjetosEtapas, bool persisteEntidade = true)
        {
            foreach (var codEtapa in codProjetosEtapas)
            {
                Excluir(codEtapa, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
	}
}
