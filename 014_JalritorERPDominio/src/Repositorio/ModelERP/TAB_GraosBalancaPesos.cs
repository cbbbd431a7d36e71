/*
 * Stores one weight reading taken on a grain scale, tied to a company and to that scale both by
 * code and by navigation reference.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;

    public class TAB_GraosBalancaPesos
    {
        #region [ Construtores ]

        public TAB_GraosBalancaPesos() { }

        #endregion [ Contruturores ]

        #region [ Propriedades ]

        public int Cod { get; set; }

        public Nullable<int> CodEmpresas { get; set; }

        public Nullable<int> CodGraosBalanca { get; set; }

        /// <summary>
        /// Null when no weight has been recorded.
        /// </summary>
        public Nullable<decimal> Peso { get; set; }

        #endregion [ Propriedades ]

        #region [ Navegação ]

        public virtual TAB_GraosBalanca TAB_GraosBalanca { get; set; }

        #endregion [ Navegação ]
    }
}
