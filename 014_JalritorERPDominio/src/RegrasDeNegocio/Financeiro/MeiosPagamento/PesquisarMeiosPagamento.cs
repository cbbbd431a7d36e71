/*
 * Loads one payment method entity by key and throws a business-rule exception when no row matches,
 * so callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento
{
    public class PesquisarMeiosPagamento
    {
        private DataBaseEntities _db;

        public PesquisarMeiosPagamento(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_MeiosPagamentos Pesquisar(int cod)
        {
            // Find checks entities already tracked by the context before it queries the database.
            var tabMeioPagamento = _db.TAB_MeiosPagamentos.Find(cod);

            if (tabMeioPagamento == null)
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException("O meio de pagamento pesquisado não foi encontrado.");

            return tabMeioPagamento;
        }
    }
}
