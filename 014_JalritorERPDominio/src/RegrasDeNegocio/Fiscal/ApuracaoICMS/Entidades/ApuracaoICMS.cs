/*
 * Holds the period totals of an ICMS assessment for one company and year-month, and computes the
 * resulting balances. AjustaValores derives the assessed debit balance, the ICMS to pay and the
 * credit balance to carry from the debit, credit, reversal and previous-balance inputs. Those
 * inputs and ValorTotalDeducoes must be set before it is called. Each value has a private backing
 * field hidden from the debugger with DebuggerBrowsable(Never), so watch windows show only the
 * public properties, all starting at 0.
 */
using Evvavex.Util;
using System.Collections.Generic;
using System.Diagnostics;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    public class ApuracaoICMS
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int AnoMes { get; set; }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorTotalDebitos = 0;
        public decimal ValorTotalDebitos
        {
            get => _ValorTotalDebitos;
            set =>_ValorTotalDebitos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorAjustesDebitos = 0;
        public decimal ValorAjustesDebitos
        {
            get => _ValorAjustesDebitos;
            set => _ValorAjustesDebitos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorTotalAjustesDebitos = 0;
        public decimal ValorTotalAjustesDebitos
        {
            get => _ValorTotalAjustesDebitos;
            set => _ValorTotalAjustesDebitos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorEstornosCreditos = 0;
        public decimal ValorEstornosCreditos
        {
            get => _ValorEstornosCreditos;
            set => _ValorEstornosCreditos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorTotalCreditos = 0;
        public decimal ValorTotalCreditos
        {
            get => _ValorTotalCreditos;
            set => _ValorTotalCreditos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorAjustesCreditos = 0;
        public decimal ValorAjustesCreditos
        {
            get => _ValorAjustesCreditos;
            set => _ValorAjustesCreditos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorTotalAjustesCreditos = 0;
        public decimal ValorTotalAjustesCreditos
        {
            get => _ValorTotalAjustesCreditos;
            set => _ValorTotalAjustesCreditos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorEstornosDebitos = 0;
        public decimal ValorEstornosDebitos
        {
            get => _ValorEstornosDebitos;
            set => _ValorEstornosDebitos = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorSaldoCredorAnterior = 0;
        public decimal ValorSaldoCredorAnterior
        {
            get => _ValorSaldoCredorAnterior;
            set => _ValorSaldoCredorAnterior = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorSaldoDevedorApurado = 0;
        public decimal ValorSaldoDevedorApurado
        {
            get => _ValorSaldoDevedorApurado;
            set => _ValorSaldoDevedorApurado = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorTotalDeducoes = 0;
        public decimal ValorTotalDeducoes
        {
            get => _ValorTotalDeducoes;
            set => _ValorTotalDeducoes = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorIcmsRecolher = 0;
        public decimal ValorIcmsRecolher
        {
            get => _ValorIcmsRecolher;
            set => _ValorIcmsRecolher = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorSaldoCredorTransportar = 0;
        public decimal ValorSaldoCredorTransportar
        {
            get => _ValorSaldoCredorTransportar;
            set => _ValorSaldoCredorTransportar = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorDebitoExtraApuracao = 0;
        public decimal ValorDebitoExtraApuracao
        {
            get => _ValorDebitoExtraApuracao;
            set => _ValorDebitoExtraApuracao = value;
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ValorSaldoDevedorTransportar = 0;
        public decimal ValorSaldoDevedorTransportar
        {
            get => _ValorSaldoDevedorTransportar;
            set => _ValorSaldoDevedorTransportar = value;
        }
        /// <summary>
        /// Adjustment lines of this assessment; this class does not initialise the list, so it is
        /// null until assigned.
        /// </summary>
        public IList<ApuracaoICMSAjustes> AjustesICMS { get; set; }

        public bool Edit { get; set; } = false;

        /// <summary>
        /// ValorSaldoDevedorTransportar and ValorDebitoExtraApuracao are not touched here.
        /// </summary>
        public void AjustaValores()
        {
            decimal valorSaldoCredor = 0;

            // Debits plus debit adjustments plus credit reversals minus credits, credit
            // adjustments, debit reversals and the previous credit balance.
            decimal valor = this.ValorTotalDebitos + this.ValorAjustesDebitos + this.ValorTotalAjustesDebitos + this.ValorEstornosCreditos -
                            (this.ValorTotalCreditos + this.ValorAjustesCreditos + this.ValorTotalAjustesCreditos + this.ValorEstornosDebitos + this.ValorSaldoCredorAnterior);
            // A negative result means credits exceed debits. For example, debits totalling 1080
            // against credits totalling 1150 give -70. The debit balance becomes 0 and
            // ConversorHelper.Absoluto turns -70 into the credit balance carried forward.
            if (valor < 0)
            {
                valorSaldoCredor = ConversorHelper.Absoluto(valor);
                valor = 0;
            }

            this.ValorSaldoDevedorApurado = valor;
            // Deductions are subtracted after the debit balance is known. With a balance of 400
            // and deductions of 100 the ICMS to pay is 300. When the balance was clamped to 0, the
            // result is minus the deductions.
            this.ValorIcmsRecolher = this.ValorSaldoDevedorApurado - this.ValorTotalDeducoes;
            
            this.ValorSaldoCredorTransportar = valorSaldoCredor;
        }

    }
}
