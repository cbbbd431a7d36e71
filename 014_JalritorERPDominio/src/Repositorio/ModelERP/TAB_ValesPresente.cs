/*
 * Holds one TAB_ValesPresente row: a Valor tied to a company, a client and a generating note, with
 * issue, validity, use and cancellation fields.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ValesPresente
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }
        public int CodNotasGeracao { get; set; }
        /// <summary>
        /// Nullable, unlike CodNotasGeracao, so a row can exist with no using note; DataUtilizacao
        /// is its nullable date.
        /// </summary>
        public Nullable<int> CodNotasUtilizacao { get; set; }
        public string IDValePresente { get; set; }
        public decimal Valor { get; set; }
        public System.DateTime DataEmissao { get; set; }
        public System.DateTime DataValidade { get; set; }
        public Nullable<System.DateTime> DataUtilizacao { get; set; }
        public string Situacao { get; set; }
        /// <summary>
        /// DataCancelamento is nullable and MotivoCancelamento a free string.
        /// </summary>
        public Nullable<System.DateTime> DataCancelamento { get; set; }
        public string MotivoCancelamento { get; set; }
    }
}
