/*
 * Loads a cash-closing record by key from the given context, or from a new one when null is
 * passed. A missing record becomes a business-rule exception rather than a null return, so callers
 * never receive null from Pesquisar.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Caixa.LancamentosCaixa
{
    public class PesquisarCaixa
    {
        private DataBaseEntities _db;

        public PesquisarCaixa(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_FinanceiroBancosCaixaFechamento Pesquisar(int codCaixa)
        {
            var caixa = _db.TAB_FinanceiroBancosCaixaFechamento.Find(codCaixa);
            if (caixa == null)
                throw new RegraDeNegocioException("Caixa não encontrado.");

            return caixa;
        }
    }
}
