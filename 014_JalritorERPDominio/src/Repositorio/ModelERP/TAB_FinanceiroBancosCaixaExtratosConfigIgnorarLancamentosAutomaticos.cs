/*
 * Validates a rule that tells which automatic bank or cash statement entries to ignore, matched by
 * bank, document, history text, a date range and a value range, and maps its columns. Validar
 * stores the mode and context and then runs the inherited Validar. Include and update both run
 * AjustarCampos, which does nothing, then the field checks, then the duplicate check, while cancel
 * and delete check nothing. Problems are collected as RegraInvalida entries in _inconformidades,
 * so several can be reported in one pass.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Infrastructure;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            // _db must be set before Validar, since the duplicate check queries through it.
            _db = db;

            Validar();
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

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // At least one text criterion is required. When both are blank, the message goes on
            // Documento and an entry with an empty message also marks Historico. The length limits
            // are checked only when this test passes.
            if (string.IsNullOrWhiteSpace(Documento)
             && string.IsNullOrWhiteSpace(Historico))
            {
                _inconformidades.Add(new RegraInvalida("É necessário informar pelo menos um dos campos [Documento ou Histórico].", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.Documento), 2));
                _inconformidades.Add(new RegraInvalida("", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.Historico), 2));
            }
            else
            {
                if (Documento != null && Documento.Length > 20) _inconformidades.Add(new RegraInvalida("Documento deve ter no máximo 20 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.Documento), 2));
                if (Historico != null && Historico.Length > 50) _inconformidades.Add(new RegraInvalida("Histórico deve ter no máximo 50 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.Historico), 2));
            }

            // Dates must come as a pair, and Inicial may equal Final. The ordering test runs only
            // when both dates are set.
            if (DataInicial == null && DataFinal != null) _inconformidades.Add(new RegraInvalida("Data Inicial não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.DataInicial), 2));
            if (DataFinal == null && DataInicial != null) _inconformidades.Add(new RegraInvalida("Data Final não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.DataFinal), 2));
            if (DataInicial != null && DataFinal != null && DataInicial > DataFinal) _inconformidades.Add(new RegraInvalida("Data Inicial deve ser menor que a Data Final.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.DataInicial), 2));

            // Values are nullable decimals, so any comparison with null is false and a null on
            // either side skips all three checks. Zero counts as not informed. Inicial 0 with
            // Final 100 reports the missing Inicial. Inicial 100 with Final 50 reports the order.
            // Inicial 100 with Final 0 reports both the missing Final and the order, because 100 >
            // 0.
            if (ValorInicial == 0 && ValorFinal > 0) _inconformidades.Add(new RegraInvalida("Valor Inicial não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorInicial), 2));
            if (ValorFinal == 0 && ValorInicial > 0) _inconformidades.Add(new RegraInvalida("Valor Final não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorFinal), 2));
            if (ValorInicial > ValorFinal) _inconformidades.Add(new RegraInvalida("Valor Inicial deve ser menor que o Valor Final.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfig>(x => x.ValorInicial), 2));
        }

        /// <summary>
        /// Another row with a different Cod is a repeat when it has the same bank, both dates, both
        /// values, and the same Documento and Historico ignoring case. When one is found, the same
        /// message is attached to each of the six criteria fields, but not to CodBancos.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            int itensRepetidos =
                _db.TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos
                    .Where(x => x.Cod != this.Cod
                        && x.CodBancos == this.CodBancos
                        && x.DataInicial == this.DataInicial
                        && x.DataFinal == this.DataFinal
                        && x.ValorInicial == this.ValorInicial
                        && x.ValorFinal == this.ValorFinal
                        && x.Documento.Equals(this.Documento, StringComparison.OrdinalIgnoreCase)
                        && x.Historico.Equals(this.Historico, StringComparison.OrdinalIgnoreCase))
                    .Count();

            if (itensRepetidos > 0)
            {
                string msg = "Configuração já cadastrada.";
                _inconformidades.Add(new RegraInvalida(msg, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>(x => x.Documento)));
                _inconformidades.Add(new RegraInvalida(msg, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>(x => x.DataInicial)));
                _inconformidades.Add(new RegraInvalida(msg, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>(x => x.DataFinal)));
                _inconformidades.Add(new RegraInvalida(msg, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>(x => x.ValorInicial)));
                _inconformidades.Add(new RegraInvalida(msg, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>(x => x.ValorFinal)));
                _inconformidades.Add(new RegraInvalida(msg, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>(x => x.Historico)));
            }
        }




        /// <summary>
        /// Cod is generated by the database on insert.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodBancos { get; set; }

        public string Documento { get; set; }

        public DateTime? DataInicial { get; set; }

        public DateTime? DataFinal { get; set; }

        public decimal? ValorInicial { get; set; }

        public decimal? ValorFinal { get; set; }

        public string Historico { get; set; }


        public virtual TAB_Bancos TAB_Bancos { get; set; }


    }
}
