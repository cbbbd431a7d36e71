/*
 * Sets a new status on a cash-closing record in the given or a newly created context, and saves at
 * once only when the caller asks.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Caixa.LancamentosCaixa
{
    public class AlterarStatusCaixa
    {
        private DataBaseEntities _db;
        

        public AlterarStatusCaixa(DataBaseEntities db = null)
        {
            if(db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Alterar(TAB_FinanceiroBancosCaixaFechamento caixa, StatusCaixa novoStatus, bool persisteEntidade)
        {
            if (caixa == null)
                throw new RegraDeNegocioException("Caixa não encontrado para realizar alteração de status.");

            caixa.Status = novoStatus;
            // This flags Status as changed, so the next SaveChanges includes it in the update,
            // whether that call happens here or in the caller.
            _db.Entry(caixa).Property(x => x.Status).IsModified = true;
            
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
