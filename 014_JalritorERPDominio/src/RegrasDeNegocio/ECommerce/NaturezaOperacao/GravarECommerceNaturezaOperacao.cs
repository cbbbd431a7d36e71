/*
 * Creates or updates an e-commerce/operation-nature link from an MV_EcommerceNaturezaOperacao. A
 * positive Cod loads and updates the existing row; otherwise a new row is built. The entity is
 * validated for the matching operation type before it is added or marked modified. SaveChanges
 * runs only when persisteEntidade is true; otherwise the change waits in the context.
 */
using System.Diagnostics.CodeAnalysis;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.NaturezaOperacao.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.NaturezaOperacao {
    public class GravarECommerceNaturezaOperacao {
        private DataBaseEntities _db;
        #region Construtores

        public GravarECommerceNaturezaOperacao(DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion
        #region Métodos Publicos

        public TAB_ECommerceNaturezaOperacao Gravar(MV_EcommerceNaturezaOperacao mvEcommerceNaturezaOperacao, bool persisteEntidade) {
            try {
                TAB_ECommerceNaturezaOperacao tabECommerceNaturezaOperacao;
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inclusao;
                // For example, Cod 5 loads row 5 and validates as Alteracao, while Cod 0 builds a
                // new row and validates as Inclusao.
                if (mvEcommerceNaturezaOperacao.Cod > 0) {
                    tabECommerceNaturezaOperacao = _db.TAB_ECommerceNaturezaOperacao.Find(mvEcommerceNaturezaOperacao.Cod);
                    if (tabECommerceNaturezaOperacao == null)
                        throw new RegraDeNegocioException("Natureza de Operação do e-commerce não encontrada!");

                    tipoValidacao = TipoDeValidacao.Alteracao;
                }
                else {
                    tabECommerceNaturezaOperacao = new TAB_ECommerceNaturezaOperacao();
                    // CodECommerce is copied only for new rows, so an update keeps the row's
                    // existing e-commerce.
                    tabECommerceNaturezaOperacao.CodECommerce = mvEcommerceNaturezaOperacao.CodECommerce;
                }

                tabECommerceNaturezaOperacao.IntegracaoID = mvEcommerceNaturezaOperacao.IntegracaoID;
                tabECommerceNaturezaOperacao.CodNaturezaOperacao = mvEcommerceNaturezaOperacao.CodNaturezaOperacao;

                // Validation runs before the context is touched, so a failed validation leaves
                // nothing added or marked modified.
                tabECommerceNaturezaOperacao.Validar(tipoValidacao, _db);

                if (tipoValidacao == TipoDeValidacao.Alteracao)
                    _db.Entry(tabECommerceNaturezaOperacao).State = EntityState.Modified;
                else
                    _db.TAB_ECommerceNaturezaOperacao.Add(tabECommerceNaturezaOperacao);


                if (persisteEntidade)
                    _db.SaveChanges();

                return tabECommerceNaturezaOperacao;

            }
            catch (RegraDeNegocioException ex) {
                // Only business-rule exceptions are rewrapped, keeping the message and the
                // original as the inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        #endregion
    }
}
