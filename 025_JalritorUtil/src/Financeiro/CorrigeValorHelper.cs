/*
 * Moves an amount between a due date and a base date. It goes forward with monthly compound
 * interest when the base date is later, and backward with discounting when it is earlier. The gap
 * is split into whole months, each weighted by its own day count, plus leftover days charged
 * simply.
 */
using System;

namespace Jalritor.Util.Financeiro
{
    public static class CorrigeValorHelper
    {
        /// <summary>
        /// Corrige o valor de um título considerando juros e descontos
        /// </summary>
        public static decimal CorrigeValor(decimal Valor, DateTime DataBase, DateTime DataVencimento, decimal TaxaJuros, decimal TaxaDesconto, string TipoJurosDiaMes = "M")
        {
            int DIVISOR_DIA = 30;
            // Rates are monthly and spread over 30 days by default; "D" treats them as daily
            // rates.
            if (TipoJurosDiaMes.ToUpper().Equals("D")) DIVISOR_DIA = 1;

            if (DataVencimento == DateTime.MinValue || DataBase == DateTime.MinValue)
                return Valor;

            decimal ValorJuros = Valor;
            string TipoMovimento = string.Empty;

            int intMes = DateHelper.DateDiff(DateHelper.DateInterval.Month, DataVencimento, DataBase);
            int intDia = DateHelper.DateDiff(DateHelper.DateInterval.Day, DataVencimento.AddMonths(intMes), DataBase);

            // These two adjustments make the month and day counts share a sign, by borrowing or
            // returning one month.
            if (intDia < 0 & intMes > 0)
            {
                intMes -= 1;
                intDia = DateHelper.DateDiff(DateHelper.DateInterval.Day, DataVencimento.AddMonths(intMes), DataBase);
            }

            if (intDia > 0 & intMes < 0)
            {
                intMes += 1;
                intDia = DateHelper.DateDiff(DateHelper.DateInterval.Day, DataVencimento.AddMonths(intMes), DataBase);
            }

            // A negative part means the base date is earlier, so both counts become positive and
            // discounting is used.
            if (intDia < 0 | intMes < 0)
            {
                intDia *= -1;
                intMes *= -1;
                TipoMovimento = "D";
            }
            else
            {
                TipoMovimento = "J";
            }

            for (int X = 1; X <= intMes; X++)
            {
                if (TipoMovimento == "J")
                    ValorJuros += (ValorJuros * (DateHelper.DateDiff(DateHelper.DateInterval.Day, DataVencimento.AddMonths(X - 1), DataVencimento.AddMonths(X)) * TaxaJuros / DIVISOR_DIA) / 100M);
                else
                    ValorJuros /= (1M + (DateHelper.DateDiff(DateHelper.DateInterval.Day, DataVencimento.AddMonths(0 - X), DataVencimento.AddMonths(1 - X)) * TaxaDesconto / DIVISOR_DIA) / 100M);
            }

            if (intDia > 0)
            {
                if (TipoMovimento.Equals("J"))
                    ValorJuros += (ValorJuros * ((TaxaJuros / DIVISOR_DIA) * intDia) / 100M);
                else
                    ValorJuros /= (1M + ((TaxaDesconto / DIVISOR_DIA) * intDia) / 100M);
            }

            return ValorJuros;
        }
    }
}
