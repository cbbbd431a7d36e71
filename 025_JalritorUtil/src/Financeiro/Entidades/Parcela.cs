/*
 * Due date and amount of one installment, filled by ParcelasHelper.GeraParcelas.
 */
using System;

namespace Jalritor.Util.Financeiro.Entidades
{
    public class Parcela
    {
        public DateTime Data
        {
            get;
            set;
        }

        public decimal Valor
        {
            get;
            set;
        }
    }
}
