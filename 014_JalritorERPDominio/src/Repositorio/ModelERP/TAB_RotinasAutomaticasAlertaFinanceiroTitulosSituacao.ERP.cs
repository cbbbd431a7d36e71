/*
 * Join row that ties an automatic financial alert routine to a financial title situation. Both
 * keys are required ints, and the virtual navigations let Entity Framework load the related rows
 * on demand.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP{
    public partial class TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao
    {
        /// <summary>
        /// Cod comes from the database identity on insert, so any value set before saving is not
        /// written.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodFinanceiroTitulosSituacao { get; set; }
        public int CodRotinasAutomaticasAlertaFinanceiro { get; set; }
    
        public virtual TAB_FinanceiroTitulosSituacao TAB_FinanceiroTitulosSituacao { get; set; }
        public virtual TAB_RotinasAutomaticasAlertaFinanceiro TAB_RotinasAutomaticasAlertaFinanceiro { get; set; }
    }
    
}
