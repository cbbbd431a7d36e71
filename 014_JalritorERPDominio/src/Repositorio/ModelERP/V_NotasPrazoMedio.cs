/*
 * Carries one note's client code, value and two average-term figures, with no navigation
 * references.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    #region Usings


    #endregion

    public class V_NotasPrazoMedio
    {

        #region [ Construtores ]

        public V_NotasPrazoMedio() { }

        #endregion [ Construtores ]

        public int Cod { get; set; }

        public int CodClientes { get; set; }

        /// <summary>
        /// The value and both averages are nullable, but the client code is not.
        /// </summary>
        public decimal? Valor { get; set; }

        public decimal? PrazoMedio { get; set; }

        public decimal? PrazoMedioPagamento { get; set; }

    }
}
