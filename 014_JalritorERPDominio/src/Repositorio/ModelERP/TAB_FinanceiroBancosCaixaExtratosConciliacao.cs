/*
 * Checks a bank-statement reconciliation record before it is inserted or updated. Both foreign-key
 * codes must be non-zero, and no other row may already link the same cash account and statement.
 * Cancel and delete add no rules. Failures are collected as RegraInvalida entries in the inherited
 * _inconformidades list rather than thrown.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroBancosCaixaExtratosConciliacao : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Stores the validation kind and the context in inherited fields before calling
        /// base.Validar; the duplicate check below queries _db, so the context must be assigned
        /// first.
        /// </summary>
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }
        protected override void ValidarAoExcluir() { }

        private void AjustarCampos() { }

        private void ValidarCampos()
        {
            // Zero counts as "not informed", since an int key cannot be null; both checks always
            // run, so both messages can be reported together.
            if (CodFinanceiroBancosCaixa == 0) _inconformidades.Add(new RegraInvalida("Código do banco caixa não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConciliacao>(x => x.CodFinanceiroBancosCaixa)));
            if (CodFinanceiroBancosCaixaExtratos == 0) _inconformidades.Add(new RegraInvalida("Código do extrato não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConciliacao>(x => x.CodFinanceiroBancosCaixaExtratos)));          
        }

        private void ValidarRegistroDuplicado()
        {
            // Excluding the record's own Cod keeps an update from matching itself; a new record
            // whose Cod is still 0 is compared against every existing row with the same pair.
            var conciliados = _db.TAB_FinanceiroBancosCaixaExtratosConciliacao.Where(c => c.CodFinanceiroBancosCaixa == CodFinanceiroBancosCaixa && c.CodFinanceiroBancosCaixaExtratos == CodFinanceiroBancosCaixaExtratos && c.Cod != Cod);
            if (conciliados.Count() > 0) _inconformidades.Add(new RegraInvalida("Conciliação bancária já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatorios>(x => x.Cod)));
        }
    }
}
