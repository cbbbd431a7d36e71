/*
 * Records one payment made against a title, holding the paid value with its discount, interest and
 * return amounts, plus the bank, note and dates involved. The title is reachable both by code and
 * by navigation reference.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;

    public class TAB_FinanceiroTitulosPagamentos
    {
        #region [ Construtores ]

        public TAB_FinanceiroTitulosPagamentos() { }

        #endregion [ Contruturores ]

        #region [ Propriedades ]

        public int Cod { get; set; }

        public Nullable<int> CodBancos { get; set; }

        public Nullable<int> CodFinanceiroTitulos { get; set; }

        /// <summary>
        /// The payment date and the record's creation date are kept apart and both nullable, so
        /// either one may be missing.
        /// </summary>
        public Nullable<System.DateTime> Data { get; set; }

        public Nullable<System.DateTime> DataCriacao { get; set; }

        public Nullable<decimal> Desconto { get; set; }

        public Nullable<decimal> Devolucao { get; set; }

        public string Historico { get; set; }

        public Nullable<decimal> Juros { get; set; }

        public Nullable<decimal> Valor { get; set; }

        public Nullable<int> CodNotas { get; set; }

        #endregion [ Propriedades ]

        #region [ Navegação ]

        public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }

        #endregion [ Navegação ]
    }
}
