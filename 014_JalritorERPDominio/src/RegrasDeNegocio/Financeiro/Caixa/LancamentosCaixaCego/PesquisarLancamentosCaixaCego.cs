/*
 * Returns the first caixa cego record linked to a cash-closing key, or null when there is none. It
 * throws nothing. With several matches, which record comes first is not fixed, because no ordering
 * is applied.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Caixa.LancamentosCaixaCego
{
    public class PesquisarLancamentosCaixaCego
    {
        private DataBaseEntities _db;

        public PesquisarLancamentosCaixaCego(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_FinanceiroBancosCaixaCego Pesquisar(int codCaixas)
        {
            TAB_FinanceiroBancosCaixaCego dados = _db.TAB_FinanceiroBancosCaixaCego
                .Where(x => x.CodFinanceiroBancosCaixaFechamento == codCaixas)
                .FirstOrDefault();
            return dados;
        }
    }
}
