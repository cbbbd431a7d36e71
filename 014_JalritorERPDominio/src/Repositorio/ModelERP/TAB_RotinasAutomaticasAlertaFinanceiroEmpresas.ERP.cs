/*
 * Join row that ties an automatic financial alert routine to a company. Both keys are non-nullable
 * ints, so every row must name both sides.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP{
    public partial class TAB_RotinasAutomaticasAlertaFinanceiroEmpresas
    {
        /// <summary>
        /// The database assigns Cod on insert, and Entity Framework reads the new value back after
        /// saving.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodRotinasAutomaticasAlertaFinanceiro { get; set; }
        public int CodEmpresas { get; set; }
    
        public virtual TAB_RotinasAutomaticasAlertaFinanceiro TAB_RotinasAutomaticasAlertaFinanceiro { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
    
}
