/*
 * Removes payment method/payment form links by key, one at a time or as a list, validating each
 * one before marking it for removal. persisteEntidade decides whether the changes are saved here
 * or left on the shared context for the caller to commit.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class ExcluirMeiosFormaPagamentos
    {
        private DataBaseEntities _db;

        public ExcluirMeiosFormaPagamentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codMeioFormaPagamento, bool persisteEntidade)
        {
            var tabMeioFormasPagamentos = _db.TAB_MeiosPagamentosFormas.Find(codMeioFormaPagamento);
            // A missing key throws before anything is removed for that key. In the list overload,
            // items handled earlier stay marked as removed on the context but unsaved.
            if (tabMeioFormasPagamentos == null)
                throw new RegraDeNegocioException("Não foi possível remover, Meio de Pagamento não encontrado.");

            tabMeioFormasPagamentos.Validar(Jalritor.Util.TipoDeValidacao.Excluir, _db);

            _db.TAB_MeiosPagamentosFormas.Remove(tabMeioFormasPagamentos);

            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }

        public void Excluir(List<int> codMeioFormaPagamento, bool persisteEntidade)
        {
            foreach (int cod in codMeioFormaPagamento)
            {
                // Each item is passed false so that the whole list is saved once at the end. An
                // empty list still calls SaveChanges when persisteEntidade is true.
                Excluir(cod, false);
            }

            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }
    }
}
