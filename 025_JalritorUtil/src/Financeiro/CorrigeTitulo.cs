/*
 * Recalculates what is owed on a title at a base date. CalcularNormal walks the individual
 * payments, and CalcularAmortizacao uses only the total already paid. Each sets Saldo and Juros,
 * then RetornaValores adds the punctuality discount and the fine. Interest and discounts for each
 * period come from CorrigeValorHelper.CorrigeValor. Some working fields are not reset between
 * calls, so a second calculation on one instance starts from what the first left.
 */
using Jalritor.Util.Financeiro.Entidades;
using System;
using System.Collections.Generic;

namespace Jalritor.Util.Financeiro
{
    public class CorrigeTitulo
    {
        /// <summary>
        /// Start of the period still open for interest: the due date, moved past a weekend by the
        /// constructor, then the date of each late payment.
        /// </summary>
        private DateTime DataAtual;
        /// <summary>
        /// Valor inicial do título.
        /// </summary>
        private decimal Valor = 0;

        /// <summary>
        /// Liquido do valor pago. (Ex.: Caso tenha sido informado no caixa um acrescimo, e o valor pago seja maior que o valor do título)
        /// </summary>
        private decimal ValorPago = 0;

        private DateTime DataVencimento = DateTime.MinValue;
        private DateTime DataBase = DateTime.MinValue;
        private decimal TaxaJuros = 0;
        private decimal TaxaDesconto = 0;
        private decimal TaxaDescontoPontualidade = 0;
        private decimal ValorDescontoPontualidade = 0;
        private decimal TaxaMulta = 0;
        /// <summary>
        /// Running interest minus discounts; it goes negative when early-payment discounts outweigh
        /// interest.
        /// </summary>
        private decimal Juros = 0;
        private decimal Saldo = 0;
        private decimal Multa = 0;

        public CorrigeTitulo
        (
            decimal Valor,
            decimal ValorPago,
            DateTime DataVencimento,
            DateTime DataBase,
            decimal TaxaJuros,
            decimal TaxaDesconto,
            decimal TaxaDescontoPontualidade,
            decimal ValorDescontoPontualidade,
            decimal TaxaMulta
        )
        {
            this.Valor = Valor;
            this.ValorPago = ValorPago;
            this.DataVencimento = DataVencimento;
            this.DataBase = DataBase;
            this.TaxaJuros = TaxaJuros;
            this.TaxaDesconto = TaxaDesconto;
            this.TaxaDescontoPontualidade = TaxaDescontoPontualidade;
            this.ValorDescontoPontualidade = ValorDescontoPontualidade;
            this.TaxaMulta = TaxaMulta;

            ValidarInformacoes();

            //Jamais calcula juros para os dias de sábado ou domingo
            if (DataVencimento.DayOfWeek == DayOfWeek.Sunday)
            {
                // Due on Sunday with the base date exactly one day later (time of day included):
                // the due date becomes Monday, so no interest days accrue.
                if (DataBase == DataVencimento.AddDays(1)) DataVencimento = DataVencimento.AddDays(1);
            }
            else if (DataVencimento.DayOfWeek == DayOfWeek.Saturday)
            {
                // Saturday works the same way: due day 6 and base day 8 give 6 + 2 = 8, so the due
                // date becomes day 8.
                if (DataBase == DataVencimento.AddDays(2)) DataVencimento = DataVencimento.AddDays(2);
            }

            // The names above are the parameters, so only DataAtual receives the shifted date; the
            // DataVencimento field keeps the original.
            this.DataAtual = DataVencimento;
        }

        private void ValidarInformacoes()
        {
            if (DataVencimento == DateTime.MinValue)
                throw new Exception("Não foi infomada a data de vencimento para recalcular o valor do título.");
            if (DataBase == DateTime.MinValue)
                throw new Exception("Não foi infomada a data base para recalcular o valor do título.");
        }

        /// <summary>
        /// Calcula juros de acordo com a descrição inidicada
        /// </summary>
        /// <returns></returns>
        public decimal CalcularNormal(List<TituloPagamento> ListTituloPagamento, bool RetornaValorJurosDescontosMulta = false)
        {
            Saldo = Valor;
            foreach (TituloPagamento tituloPagamento in ListTituloPagamento)
            {
                // A payment with a return amount adds no interest or discount but still lowers
                // Saldo below.
                if (tituloPagamento.ValorDevolucao == 0)
                {
                    if (DateHelper.DateDiff(DateHelper.DateInterval.Day, DataVencimento, tituloPagamento.Data) > 0)
                    {
                        // Late payment: interest on Saldo plus Juros from DataAtual to the payment
                        // date. DataAtual then moves there, so the next period starts at that
                        // date.
                        Juros += CorrigeValorHelper.CorrigeValor(Saldo + Juros, tituloPagamento.Data, DataAtual, TaxaJuros, TaxaDesconto) - (Saldo + Juros);
                        DataAtual = tituloPagamento.Data;
                    }
                    else {
                        // Payment before the due date: CorrigeValor discounts the payment's own
                        // value back to its date, so this adds a negative amount.
                        Juros += CorrigeValorHelper.CorrigeValor(tituloPagamento.Valor, tituloPagamento.Data, DataVencimento, TaxaJuros, TaxaDesconto) - tituloPagamento.Valor;
                    }                    

                    if (Juros != 0)
                    {
                        // Removes the interest this payment already carried and restores the
                        // discount it granted; skipped while Juros is exactly zero.
                        Juros -= tituloPagamento.ValorJuros;
                        Juros += tituloPagamento.ValorDesconto;
                    }
                }

                // Saldo starts from Valor at the top of this method and each payment reduces it.
                Saldo -= tituloPagamento.Valor;
            }

            // Last period, from DataAtual to DataBase, charged on the remaining balance plus the
            // interest so far.
            if (DataBase != DateTime.MinValue)
                Juros += CorrigeValorHelper.CorrigeValor(Saldo + Juros, DataBase, DataAtual, TaxaJuros, TaxaDesconto) - (Saldo + Juros);

            return RetornaValores(RetornaValorJurosDescontosMulta);
        }

        /// <summary>
        /// Calcula juros desconsiderando qualquer pagamento no período.
        /// </summary>
        /// <returns></returns>
        public decimal CalcularAmortizacao(DateTime DataUltimoPagamento, bool RetornaValorJurosDescontosMulta = false)
        {
            // Juros is assigned here, not added to.
            Saldo = Valor - ValorPago;
            DataAtual = DataVencimento;
            if (DataUltimoPagamento == DateTime.MinValue)
            {
                if (DataAtual < DataVencimento)
                    DataAtual = DataUltimoPagamento;
            }

            // When DataBase is not after the due date, CorrigeValor discounts and Juros comes out
            // negative.
            if (DateHelper.DateDiff(DateHelper.DateInterval.Day, DataVencimento, DataBase) > 0)
            {
                Juros = CorrigeValorHelper.CorrigeValor(Saldo, DataBase, DataAtual, TaxaJuros, TaxaDesconto) - Saldo;
            }
            else
            {
                Juros = CorrigeValorHelper.CorrigeValor(Saldo, DataBase, DataVencimento, TaxaJuros, TaxaDesconto) - Saldo;
            }

            return RetornaValores(RetornaValorJurosDescontosMulta);
        }

        private decimal RetornaValores(bool RetornaValorJurosDescontosMulta)
        {
            CalculaDescontoPontualidade();
            CalculaValorMulta();

            // True returns only the adjustments and leaves out Saldo.
            if (RetornaValorJurosDescontosMulta == false)
                return Saldo + Juros - this.ValorDescontoPontualidade + this.Multa;
            else
                return Juros - this.ValorDescontoPontualidade + this.Multa;
        }

        private void CalculaDescontoPontualidade()
        {
            // Compares with the unshifted due date. Valor 200 at rate 5 adds 10, and it adds again
            // on every call.
            if (this.DataBase <= this.DataVencimento)
            {
                if (this.TaxaDescontoPontualidade > 0)
                    this.ValorDescontoPontualidade += Valor * this.TaxaDescontoPontualidade / 100;
            }
        }

        private void CalculaValorMulta()
        {
            // Taken from Saldo with no date check: Saldo 1000 at TaxaMulta 2 gives 20.
            this.Multa = (this.Saldo) * this.TaxaMulta / 100;
        }
    }
}
