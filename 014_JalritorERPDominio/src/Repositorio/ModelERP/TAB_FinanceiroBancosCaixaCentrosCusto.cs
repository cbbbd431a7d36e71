/*
 * Holds one row that splits an amount across a cost center and sub cost center, linked to a bank
 * or cash entry both by its code and by a navigation reference.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;

    public class TAB_FinanceiroBancosCaixaCentrosCusto
    {
        #region [ Construtores ]

        public TAB_FinanceiroBancosCaixaCentrosCusto() { }

        #endregion [ Contruturores ]

        #region [ Propriedades ]

        public int Cod { get; set; }

        public Nullable<int> CodCentrosCusto { get; set; }

        public Nullable<int> CodSubCentrosCusto { get; set; }

        public Nullable<int> CodFinanceiroBancosCaixa { get; set; }

        /// <summary>
        /// Nullable, so an allocation row can exist with no amount set.
        /// </summary>
        public Nullable<decimal> Valor { get; set; }

        #endregion [ Propriedades ]

        #region [ Navegação ]

        public virtual TAB_FinanceiroBancosCaixa TAB_FinanceiroBancosCaixa { get; set; }

        #endregion [ Navegação ]
    }
}
