/*
 * One payment on a title, read by CorrigeTitulo.CalcularNormal.
 */
using System;

namespace Jalritor.Util.Financeiro.Entidades
{
    public class TituloPagamento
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

        public decimal ValorJuros
        {
            get;
            set;
        }

        public decimal ValorDesconto
        {
            get;
            set;
        }

        /// <summary>
        /// A nonzero value makes CalcularNormal skip interest for this payment while still
        /// deducting its Valor.
        /// </summary>
        public decimal ValorDevolucao
        {
            get;
            set;
        }
    }
}
