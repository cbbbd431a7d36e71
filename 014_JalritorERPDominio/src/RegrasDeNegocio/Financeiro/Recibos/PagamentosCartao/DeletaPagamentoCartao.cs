/*
 * Removes one card-payment record by key and saves at once, throwing RegraDeNegocioException when
 * no record has that key; the caller supplies and owns the context.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao
{
    public class DeletaPagamentoCartao 
    {
        private DataBaseEntities _db { get; set; }

        public DeletaPagamentoCartao(DataBaseEntities db)
        {
            _db = db;
        }
        
        public void Deletar(int codPagamentoCartao)
        {
            TAB_FinanceiroRecibosPagamentosCartao pagamentoCartao = _db.TAB_FinanceiroRecibosPagamentosCartao.Find(codPagamentoCartao);
            if (pagamentoCartao == null) throw new RegraDeNegocioException("Pagamento não encontrado!");

            _db.TAB_FinanceiroRecibosPagamentosCartao.Remove(pagamentoCartao);
            // Because the context is shared, this save also commits any other changes pending in
            // it.
            _db.SaveChanges();
        }
    }
}
