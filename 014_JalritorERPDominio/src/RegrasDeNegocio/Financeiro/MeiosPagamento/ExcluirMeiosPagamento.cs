/*
 * Deletes a payment method together with every link row that points to it. It shares one context
 * with ExcluirMeiosFormaPagamentos, so all removals commit in a single SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class ExcluirMeiosPagamento
    {
        private DataBaseEntities _db;

        public ExcluirMeiosPagamento(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codMeioPagamento, bool persisteEntidade)
        {
            var tabMeioPagamento = _db.TAB_MeiosPagamentos.Find(codMeioPagamento);
            if (tabMeioPagamento == null)
                throw new RegraDeNegocioException("Não foi possível remover, Meio de Pagamento não encontrado.");

            tabMeioPagamento.Validar(Jalritor.Util.TipoDeValidacao.Excluir, _db);

            // Only the keys are read here; the list overload then finds, validates and removes
            // each link without saving.
            var excluirMeioFormasPagamentos = _db.TAB_MeiosPagamentosFormas.Where(mfp => mfp.CodMeiosPagamentos == codMeioPagamento).Select(mfp => mfp.Cod).ToList();

            new ExcluirMeiosFormaPagamentos(_db).Excluir(excluirMeioFormasPagamentos,false);

            // The method is removed after its links, and nothing is written unless
            // persisteEntidade is true.
            _db.TAB_MeiosPagamentos.Remove(tabMeioPagamento);

            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }
    }
}
