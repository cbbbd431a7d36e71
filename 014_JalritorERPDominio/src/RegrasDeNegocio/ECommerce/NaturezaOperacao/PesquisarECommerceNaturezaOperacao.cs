/*
 * Looks up a single e-commerce/operation-nature link by key on the given or a newly created
 * context. When no row matches, it throws a business-rule exception instead of returning null.
 */
using System.Diagnostics.CodeAnalysis;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.NaturezaOperacao {
    public class PesquisarECommerceNaturezaOperacao {
        private DataBaseEntities _db;
        #region Construtores

        public PesquisarECommerceNaturezaOperacao(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion
        #region Métodos Publicos

        public TAB_ECommerceNaturezaOperacao Pesquisar(int cod) {
            // Find first checks entities already tracked by the context, then queries the
            // database.
            TAB_ECommerceNaturezaOperacao tabECommerceNaturezaOperacao = _db.TAB_ECommerceNaturezaOperacao.Find(cod);
            if (tabECommerceNaturezaOperacao == null)
                throw new RegraDeNegocioException("Natureza de Operação do e-commerce não encontrada!");
            return tabECommerceNaturezaOperacao;
        }

        #endregion
    }
}
