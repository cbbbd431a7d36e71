/*
 * Deletes forecast change records by key, one or many. Each record is validated before removal,
 * and changes are saved through the context only when persisteEntidade is true.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Previsao
{
    public class ExcluirAlteracaoPrevisao
    {
        private DataBaseEntities _db { get; set; }
        public ExcluirAlteracaoPrevisao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Throws RegraDeNegocioException when the key is not found. With persisteEntidade false,
        /// the removal stays pending until the caller's SaveChanges.
        /// </summary>
        public void Excluir(int codProjetosAlteracoesPrevisao, bool persisteEntidade = true)
        {
            var alteracao = _db.crm_TAB_ProjetosAlteracoesPrevisao.Find(codProjetosAlteracoesPrevisao);

            if (alteracao == null)
                throw new RegraDeNegocioException("Alteração não foi encontrado para realizar a exclusão.");

            // Deletion validation runs before Remove, so a record that fails it is never marked
            // for deletion.
            alteracao.Validar(TipoDeValidacao.Excluir, _db);

            _db.crm_TAB_ProjetosAlteracoesPrevisao.Remove(alteracao);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Each record is removed with saving turned off, and then all of them are saved in one
        /// SaveChanges. If a lookup or validation throws, the loop stops before saving, and earlier
        /// removals stay marked only in the context. An empty list removes nothing.
        /// </summary>
        public void Excluir(List<int> codProjetosAlteracoesPrevisao, bool persisteEntidade = true)
        {
            foreach (var alteracao in codProjetosAlteracoesPrevisao)
            {
                Excluir(alteracao, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
