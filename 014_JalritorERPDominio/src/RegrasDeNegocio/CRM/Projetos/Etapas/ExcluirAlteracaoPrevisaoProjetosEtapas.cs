/*
 * Deletes stage forecast-change records, one at a time or in a batch, each after delete validation
 * against the shared context. The batch overload removes every code without saving and then saves
 * once, so all deletions reach the database in one SaveChanges call.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Etapas
{
    public class ExcluirAlteracaoPrevisaoProjetosEtapas
    {
        private DataBaseEntities _db;

        public ExcluirAlteracaoPrevisaoProjetosEtapas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codEtapasAlteracoesPrevisao, bool persisteEntidade = true)
        {
            var alteracaoPrevisao = _db.crm_TAB_ProjetosEtapasAlteracoesPrevisao.Find(codEtapasAlteracoesPrevisao);
            // Find returns null for an unknown code, and that is raised as a business-rule error.
            if (alteracaoPrevisao == null)
                throw new RegraDeNegocioException("Alteração não foi encontrado para realizar a exclusão.");
            alteracaoPrevisao.Validar(TipoDeValidacao.Excluir, _db);
            _db.crm_TAB_ProjetosEtapasAlteracoesPrevisao.Remove(alteracaoPrevisao);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codEtapasAlteracoesPrevisao, bool persisteEntidade = true)
        {
            foreach (var cod in codEtapasAlteracoesPrevisao)
            {
                // If one code fails, the exception stops the loop; earlier removals stay pending
                // in the context and this method does not save them.
                Excluir(cod, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
