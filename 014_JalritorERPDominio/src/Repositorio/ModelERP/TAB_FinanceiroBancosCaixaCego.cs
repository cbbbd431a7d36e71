/*
 * Records the amounts per payment kind (cash, cheque, credit and debit card, boleto, on-account
 * and Pix) for a register closing, together with the user, bank or till, and company. Validar sets
 * the validation type and database context and runs the inherited validation; it writes no audit
 * record. Insert and update call AjustarCampos, which changes nothing, and then ValidarCampos;
 * cancel and delete add no checks. ValidarCampos queries the database to confirm that the company
 * is active and that the chosen bank accepts entries from that company. Every failure is collected
 * in _inconformidades.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Linq;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Evvavex.Util;
    using System.ComponentModel.DataAnnotations.Schema;

    public partial class TAB_FinanceiroBancosCaixaCego : EntidadeRN, IEntidade
    {
		public int Cod { get; set; }
        public int CodUsuarios { get; set; }
        public int CodFinanceiroBancosCaixaFechamento { get; set; }
        public int CodBancos { get; set; }
        public int CodEmpresas { get; set; }
        public decimal ValorDinheiro { get; set; }
        public decimal ValorCheque { get; set; }
        public decimal ValorCartaoCredito { get; set; }
        public decimal ValorCartaoDebito { get; set; }
        public decimal ValorBoleto { get; set; }
        public decimal ValorAPrazo { get; set; }
        public decimal ValorPix { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_Bancos TAB_Bancos { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_FinanceiroBancosCaixaFechamento TAB_FinanceiroBancosCaixaFechamento { get; set; }


        /// <summary>
        /// Not mapped to a column. The constructor sets it to true, and a caller can set it to
        /// false to skip the active-company lookup in ValidarCampos.
        /// </summary>
        [NotMapped]
        public bool ValidarEmpresaInativa { get; set; }

        public TAB_FinanceiroBancosCaixaCego()
        {
            this.ValidarEmpresaInativa = true;
        }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();
        }

        protected override void ValidarAoAtualizar() 
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }

        /// <summary>
        /// All rules run in sequence and each failure is added separately, so one call can report
        /// several problems.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodFinanceiroBancosCaixaFechamento == 0) _inconformidades.Add(new RegraInvalida("Caixa não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.CodFinanceiroBancosCaixaFechamento)));

            // The active-company check runs only when a company code is given, so a missing
            // company produces one message instead of two.
            if (CodEmpresas == 0) _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.CodEmpresas)));
            else
            {
                if (ValidarEmpresaInativa)
                {
                    // Selecting only Ativo yields a bool. A company code with no matching row
                    // therefore gives false from FirstOrDefault and is reported as deactivated as
                    // well.
                    var ativo = _db.TAB_Empresas.Where(emp => emp.Cod == this.CodEmpresas).Select(emp => emp.Ativo).FirstOrDefault();
                    if (!ativo) _inconformidades.Add(new RegraInvalida("Empresa informada está desativada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.CodEmpresas)));
                }
            }

            if (CodBancos == 0) _inconformidades.Add(new RegraInvalida("Banco não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.CodBancos)));

            if (CodUsuarios == 0) _inconformidades.Add(new RegraInvalida("Usuário não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.CodUsuarios)));

            // Each of these payment kinds rejects negative amounts and allows zero, so an unused
            // kind can stay at 0.
            if (ValorDinheiro < 0) _inconformidades.Add(new RegraInvalida("Forma de pagamento dinheiro deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.ValorDinheiro)));
            if (ValorCartaoCredito < 0) _inconformidades.Add(new RegraInvalida("Forma de pagamento cartão de crédito deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.ValorCartaoCredito)));
            if (ValorCartaoDebito < 0) _inconformidades.Add(new RegraInvalida("Forma de pagamento cartão de débito deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.ValorCartaoDebito)));
            if (ValorBoleto < 0) _inconformidades.Add(new RegraInvalida("Forma de pagamento boleto deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.ValorBoleto)));
            if (ValorAPrazo < 0) _inconformidades.Add(new RegraInvalida("Forma de pagamento à prazo deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.ValorAPrazo)));
            if (ValorCheque < 0) _inconformidades.Add(new RegraInvalida("Forma de pagamento cheque deve ser maior ou igual a zero.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.ValorCheque)));

            // Bank ownership is checked only when a bank code is given, because a zero code was
            // already reported above.
            if (this.CodBancos > 0)
            {
                // One query returns the bank's own registered company (with null turned into 0)
                // and the list of companies linked to the bank through TAB_BancosEmpresas.
                var banco = this._db.TAB_Bancos
                    .Where(b => b.Cod == this.CodBancos)
                    .Select(b => new {
                        CodEmpresasCadastroBanco = b.CodEmpresas ?? 0,
                        CodEmpresas = _db.TAB_BancosEmpresas.Where(e => e.CodBancos == b.Cod).Select(e => e.CodEmpresas).ToList(),
                        b.ControlarFechamentoCaixa
                    }).FirstOrDefault();

                // The entry passes if its company is the bank's registered company or appears in
                // the linked list. For example, a bank registered to company 3 and linked to 5 and
                // 7 accepts 3, 5 or 7 and rejects 9.
                if (banco.CodEmpresasCadastroBanco != this.CodEmpresas 
                    && ( banco.CodEmpresas == null || !banco.CodEmpresas.Contains(this.CodEmpresas) ) )
                {
                    // The company description is read only so the rejection message can name the
                    // company.
                    var empresa = _db.TAB_Empresas.Where(e => e.Cod == this.CodEmpresas).Select(e => e.Descricao).FirstOrDefault();
                    var msg = $"Banco/Caixa informado não aceita lançamentos da empresa {empresa}";
                    _inconformidades.Add(new RegraInvalida(msg, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaCego>(x => x.CodEmpresas)));
                }
            }
        }

        private void AjustarCampos()
        {
        }
    }
}
