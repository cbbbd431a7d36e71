/*
 * Deletes one e-commerce/operation-nature link, either located by key or passed in as an entity,
 * after running its exclusion validation. Saving can be deferred so the removal joins a larger
 * unit of work on a shared context.
 */
using System.Diagnostics.CodeAnalysis;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.NaturezaOperacao {
    public class ExcluirECommerceNaturezaOperacao {
        private DataBaseEntities _db;

        #region Construtores

        public ExcluirECommerceNaturezaOperacao(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion
        #region Métodos Publicos

        public void Excluir(int codECommerceNaturezaOperacao, bool persisteEntidade = true) {
            // Find returns null for an unknown key, and the overload below turns that into a
            // business-rule exception.
            var tabECommerceNaturezaOperacao = _db.TAB_ECommerceNaturezaOperacao.Find(codECommerceNaturezaOperacao);
            Excluir(tabECommerceNaturezaOperacao, persisteEntidade);

        }

        public void Excluir(TAB_ECommerceNaturezaOperacao tabECommerceNaturezaOperacao, bool persisteEntidade) {
            if (tabECommerceNaturezaOperacao == null)
                throw new RegraDeNegocioException("Natureza de Operação do e-commerce não encontrada para ser excluída.");

            // Validation runs before Remove, so if it throws, the context is left without a
            // pending deletion.
            tabECommerceNaturezaOperacao.Validar(TipoDeValidacao.Exclusao, _db);
            _db.TAB_ECommerceNaturezaOperacao.Remove(tabECommerceNaturezaOperacao);

            if (persisteEntidade)
                _db.SaveChanges();
        }
        #endregion
    }
}
