/*
 * Entity for a delivery record of one note item: the delivered quantity and an optional quantity
 * still to deliver.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public class TAB_NotasItensEntregas
    {
        public int Cod { get; set; }
        public int CodNotasItens { get; set; }
        public decimal QuantidadeEntregue { get; set; }
        /// <summary>
        /// Nullable unlike the delivered quantity, so null is distinct from zero.
        /// </summary>
        public Nullable<decimal> QuantidadeEntregar { get; set; }
    
        public virtual TAB_NotasItens TAB_NotasItens { get; set; }
    }
}
