/*
 * Holds one row that splits a CTe freight value and its ICMS, PIS and COFINS amounts over a note,
 * with nullable keys for an optional referenced note, note item, CTe note and user. Virtual
 * navigation properties sit beside those key columns, and Entity Framework can override them in
 * proxies to load the related rows on first access.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP{
    public partial class TAB_NotasItensRateioFreteCTe
    {
        public TAB_NotasItensRateioFreteCTe()
        {
        }
    
        public int Cod { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodNotas { get; set; }
        /// <summary>
        /// All amounts are nullable, so a missing value stays null rather than zero, and any sum
        /// over these rows has to allow for null.
        /// </summary>
        public Nullable<decimal> ValorFrete { get; set; }
        public Nullable<decimal> ValorICMS { get; set; }
        public Nullable<decimal> ValorPIS { get; set; }
        public Nullable<decimal> ValorCOFINS { get; set; }
        public Nullable<int> CodNotasReferenciada { get; set; }
        public Nullable<int> CodNotasItensReferenciada { get; set; }
        public Nullable<int> CodNotasCTE { get; set; }
    
        public virtual TAB_Notas TAB_Notas { get; set; }
        /// <summary>
        /// Two navigations point at TAB_Notas, so Entity Framework conventions alone cannot pair
        /// each one with its key column.
        /// </summary>
        public virtual TAB_Notas TAB_NotasCTE { get; set; }
        public virtual TAB_NotasItens TAB_NotasItensReferenciada { get; set; }
        public virtual TAB_NotasReferenciadas TAB_NotasReferenciadas { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
    
}
