/*
 * Creates or updates a caixa cego record for an existing cash closing. In the same context, it
 * moves that closing from Aberto to AguardandoConferência. The model's Cod chooses between insert
 * and edit, and the entity's own Validar check runs before anything is queued. One optional
 * SaveChanges commits the record and the status change together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Caixa.LancamentosCaixa;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Caixa.LancamentosCaixaCego.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Caixa.LancamentosCaixaCego
{
    public class GravarLancamentosCaixaCego
    {
        private DataBaseEntities _db;

        public GravarLancamentosCaixaCego(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Gravar(MV_LancamentosCaixaCego lancamentosCaixaCego, bool persisteEntidade)
        {
            TAB_FinanceiroBancosCaixaCego financeiroBancosCaixaCego = new TAB_FinanceiroBancosCaixaCego();
            // The closing is looked up first, so an unknown closing key fails before any caixa
            // cego record is touched.
            var caixa = _db.TAB_FinanceiroBancosCaixaFechamento.Find(lancamentosCaixaCego.CodFinanceiroBancosCaixaFechamento);
            TipoDeValidacao tipoValidacao = TipoDeValidacao.Incluir;
            if (caixa == null)
                throw new RegraDeNegocioException("Caixa não encontrado para fazer lançamentos!");
            
            // A Cod above zero means edit. For example, Cod 15 loads record 15 and validates as
            // Editar, while Cod 0 keeps the new empty entity and validates as Incluir.
            if (lancamentosCaixaCego.Cod > 0)
            {
                financeiroBancosCaixaCego = _db.TAB_FinanceiroBancosCaixaCego.Find(lancamentosCaixaCego.Cod);
                tipoValidacao = TipoDeValidacao.Editar;
                if (financeiroBancosCaixaCego == null)
                    throw new RegraDeNegocioException("Caixa cego não encontrado ao realziar pesquisa!");
            }
            financeiroBancosCaixaCego.CodBancos = lancamentosCaixaCego.CodBancos;
            financeiroBancosCaixaCego.CodEmpresas = lancamentosCaixaCego.CodEmpresas;
            financeiroBancosCaixaCego.CodFinanceiroBancosCaixaFechamento = lancamentosCaixaCego.CodFinanceiroBancosCaixaFechamento;
            financeiroBancosCaixaCego.CodUsuarios = lancamentosCaixaCego.CodUsuarios;
            financeiroBancosCaixaCego.ValorAPrazo = lancamentosCaixaCego.ValorAPrazo;
            financeiroBancosCaixaCego.ValorBoleto = lancamentosCaixaCego.ValorBoleto;
            financeiroBancosCaixaCego.ValorCartaoCredito = lancamentosCaixaCego.ValorCartaoCredito;
            financeiroBancosCaixaCego.ValorCartaoDebito = lancamentosCaixaCego.ValorCartaoDebito;
            financeiroBancosCaixaCego.ValorCheque = lancamentosCaixaCego.ValorCheque;
            financeiroBancosCaixaCego.ValorDinheiro = lancamentosCaixaCego.ValorDinheiro;
            financeiroBancosCaixaCego.ValorPix = lancamentosCaixaCego.ValorPix;
            // Validation runs after every field is copied, so it checks the final values. A
            // failure stops before the record is added or marked modified.
            financeiroBancosCaixaCego.Validar(tipoValidacao, _db);

            if (tipoValidacao == TipoDeValidacao.Incluir)
                _db.TAB_FinanceiroBancosCaixaCego.Add(financeiroBancosCaixaCego);
            else if (tipoValidacao == TipoDeValidacao.Editar)
                _db.Entry(financeiroBancosCaixaCego).State = System.Data.Entity.EntityState.Modified;

            // Only an Aberto closing changes status, and closings in any other state keep theirs.
            // Passing false defers that save so it commits together with the record below.
            if (caixa.Status == StatusCaixa.Aberto)
                new AlterarStatusCaixa(_db).Alterar(caixa, StatusCaixa.AguardandoConferência, false);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
